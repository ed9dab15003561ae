using System;
using System.Data;
using System.Collections.Generic;
using System.Collections;
using System.Data.Common;
using System.Data.SqlClient;
using static OBRIVIA.Processing.ProcessManager;
using OBRIVIA.Objects;
using OBRIVIA.Utilities.General;
using System.Linq;
using OBRIVIA.Data;
using static OBRIVIA.Config;

namespace ObriviaPDA_Processes
{
    public static partial class Session
    {

        #region PDAAfterLoginERP
        /// <summary>
        /// Proceso que lanza Obrivia PDA App en el login.
        /// </summary>
        /// <param name="Entity">Unspecified. Not used.</param>
        /// <param name="ret">Processes return code.</param>
        public static bool PDAAfterLoginERP(EntityObject Entity, int IdAlmacen, int IdTerminal, string IdMaquina, ref ProcessHelper ret)
        {
            String nombreMaquina = "";
            int? idDocSesion = null;
            Int32? idTipoMaquina = null;
            Int32? idSubtipoMaquina = null;
            try
            {
                if (ret.ConfToken.UserSecurity["currentUserLogin"].ToString().ToLower() != "guest")
                {
                    // Obtener la cadena de conexión a datos y los datos de conexión de ERP.
                    // En las variables de seguridad de Obrivia deben existir las variables de seguridad currentReference con el IdEmpleado usado por ERP y currentSubReference con el
                    // IdDelegacion usado en ERP.
                    ArrayList context = new ArrayList();
                    DataManager dm = new DataManager("DataConnectionString", false, context);
                    DataSet ds = new DataSet();

                    //SQL Stored Procedure pSGA_PDA_Sesion /IdAplicacion, IdEmpleado, IdDelegacion, IdTerminal, IdMaquina, IdAlmacen/ - Conexión con ERP.
                    BaseCollection coll = new BaseCollection();
                    if (Util.IsBlank(ret.ConfToken.UserSecurity["currentReference"]))
                    {
                        throw new System.ArgumentException("Error creando Ahora Sesion. El campo reference debe incluir el IdEmpleado");
                    }

                    if (Util.IsBlank(ret.ConfToken.UserSecurity["currentSubReference"]))
                    {
                        throw new System.ArgumentException("Error creando Ahora Sesion. El campo subReference debe incluir el IdDelegacion");
                    }

                    if (Util.IsBlank(IdTerminal))
                    {
                        throw new System.ArgumentException("Error creando PDA Sesion. El IdTerminal no puede ser nulo");
                    }

                    coll.Add("IdAplicacion", AppSettings["ProjectName"].Value);
                    coll.Add("IdEmpleado", Convert.ToInt32(ret.ConfToken.UserSecurity["currentReference"])); 
                    coll.Add("IdDelegacion", Convert.ToInt32(ret.ConfToken.UserSecurity["currentSubReference"])); 
                    coll.Add("IdTerminal", IdTerminal);
                    coll.Add("IdMaquina", IdMaquina);
                    coll.Add("IdAlmacen", IdAlmacen);

                    if (dm.ExecuteStoredResult("pSGA_PDA_Sesion", coll, ref ds, "SQLInstruction,ErrorMsg"))
                    {
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            context.Add(row["SQLInstruction"]);
                        }
                        ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext = context;

                        // Obtenemos la descripción de la máquina
                        DataTable dtTemp = dm.DataTable("SELECT Descrip from Articulos WHERE IdArticulo=@IdMaquina", new List<DbParameter> { dm.Parameter("@IdMaquina", (object)IdMaquina ?? DBNull.Value) });
                        nombreMaquina = (String)dtTemp.Rows[0][0];

                        // Obtenemos iddocsesion
                        dtTemp = dm.DataTable("SELECT dbo.fundameIdDocsesion()", null);
                        idDocSesion = (Int32)dtTemp.Rows[0][0];

                        // Obtenemos idTipoMaquina y subtipoMaquina
                        dtTemp = dm.DataTable("SELECT IdTipoMaquina, IdSubtipoMaq from Articulos_Maquinas WHERE IdArticulo = @IdMaquina", new List<DbParameter> { dm.Parameter("@IdMaquina", (object)IdMaquina ?? DBNull.Value) });
                        idTipoMaquina = (Int32)dtTemp.Rows[0][0];
                        if (dtTemp.Rows[0][1] is DBNull)
                        {
                            throw new System.ArgumentException("La máquina seleccionada no tiene definido un subtipo. El subtipo es necesario para el filtrado de trabajos por empleado. Cree y asigne subtipos desde el Admon de Ahora ERP.");
                        }
                        idSubtipoMaquina = (Int32)dtTemp.Rows[0][1];

                        // Guardamos idsesion, terminal, máquina y alamcen en las variables de seguridad. Estas variables se necesitarán para crear una sesión en ERP al loguearse.
                        if (ret.ConfToken.UserSecurity.DefaultVars.ContainsKey("currentIdDocSesion"))
                        {
                            ret.ConfToken.UserSecurity.DefaultVars["currentIdDocSesion"] = idDocSesion;
                        }
                        else
                        {
                            ret.ConfToken.UserSecurity.DefaultVars.Add("currentIdDocSesion", idDocSesion);
                        }
                        if (ret.ConfToken.UserSecurity.DefaultVars.ContainsKey("currentAlmacen"))
                        {
                            ret.ConfToken.UserSecurity.DefaultVars["currentAlmacen"] = IdAlmacen;
                        }
                        else
                        {
                            ret.ConfToken.UserSecurity.DefaultVars.Add("currentAlmacen", IdAlmacen);
                        }
                        if (ret.ConfToken.UserSecurity.DefaultVars.ContainsKey("currentTerminal"))
                        {
                            ret.ConfToken.UserSecurity.DefaultVars["currentTerminal"] = IdTerminal;
                        }
                        else
                        {
                            ret.ConfToken.UserSecurity.DefaultVars.Add("currentTerminal", IdTerminal);
                        }
                        if (ret.ConfToken.UserSecurity.DefaultVars.ContainsKey("currentMaquina"))
                        {
                            ret.ConfToken.UserSecurity.DefaultVars["currentMaquina"] = IdMaquina;
                        }
                        else
                        {
                            ret.ConfToken.UserSecurity.DefaultVars.Add("currentMaquina", IdMaquina);
                        }
                        if (ret.ConfToken.UserSecurity.DefaultVars.ContainsKey("currentNombreMaquina"))
                        {
                            ret.ConfToken.UserSecurity.DefaultVars["currentNombreMaquina"] = nombreMaquina;
                        }
                        else
                        {
                            ret.ConfToken.UserSecurity.DefaultVars.Add("currentNombreMaquina", nombreMaquina);
                        }
                        if (ret.ConfToken.UserSecurity.DefaultVars.ContainsKey("currentTipoMaquina"))
                        {
                            ret.ConfToken.UserSecurity.DefaultVars["currentTipoMaquina"] = idTipoMaquina;
                        }
                        else
                        {
                            ret.ConfToken.UserSecurity.DefaultVars.Add("currentTipoMaquina", idTipoMaquina);
                        }
                        if (ret.ConfToken.UserSecurity.DefaultVars.ContainsKey("currentSubtipoMaquina"))
                        {
                            ret.ConfToken.UserSecurity.DefaultVars["currentSubtipoMaquina"] = idSubtipoMaquina;
                        }
                        else
                        {
                            ret.ConfToken.UserSecurity.DefaultVars.Add("currentSubtipoMaquina", idSubtipoMaquina);
                        }
                        // Si no hay problemas lanzamos el javascript de login.
                        ret.Success = true;
                    }
                    else
                    {
                        throw new System.InvalidOperationException(
                                    ((!string.IsNullOrEmpty(dm.ErrorMessage)) ? dm.ErrorMessage : dm.LastException.InnerException.Message),
                                    dm.LastException);
                    }
                }// fin login no es guest
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
            // Login Correcto
            ret.Success = true;
            ret.JSCode = string.Format("obrivia.pda.afterLogin('{0}','{1}','{2}','{3}','{4}','{5}','{6}');"
                                                        , idDocSesion, IdAlmacen, IdTerminal, EncodeJsString(IdMaquina), EncodeJsString(nombreMaquina), idTipoMaquina, idSubtipoMaquina);
            return true;
        }

        private static string EncodeJsString(string value)
        {
            if (string.IsNullOrEmpty(value)) return string.Empty;
            System.Text.StringBuilder sb = new System.Text.StringBuilder(value.Length);
            foreach (char c in value)
            {
                if (c < 0x20 || c == '\'' || c == '"' || c == '\\' || c == '<' || c == '>' || c == '&' || c == '\u2028' || c == '\u2029')
                {
                    sb.AppendFormat("\\u{0:x4}", (int)c);
                }
                else
                {
                    sb.Append(c);
                }
            }
            return sb.ToString();
        }
        #endregion

        #region PDAAfterLogoutERP
        /// <summary>
        /// Proceso que lanza Obrivia PDA App en el logout.
        /// </summary>
        /// <param name="Entity">Unspecified. Not used.</param>
        /// <param name="ret">Processes return code.</param>
        public static bool PDAAfterLogoutERP(EntityObject Entity, ref ProcessHelper ret)
        {
            try
            {
                if (ret.ConfToken.UserSecurity["currentUserLogin"].ToString().ToLower() != "guest")
                {
                    // Obtener la cadena de conexión a datos y los datos de conexión de ERP.
                    // En las variables de seguridad de Obrivia deben existir las variables de seguridad currentReference con el IdEmpleado usado por ERP y currentSubReference con el
                    // IdDelegacion usado en ERP.
                    ArrayList context = new ArrayList();
                    DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                    DataSet ds = new DataSet();

                    //SQL Stored Procedure pSGA_PDA_Sesion_LogOut /IdAplicacion, IdEmpleado, IdDelegacion/ - Conexión con ERP.
                    BaseCollection coll = new BaseCollection();
                    if (Util.IsBlank(ret.ConfToken.UserSecurity["currentReference"]))
                    {
                        throw new System.ArgumentException("Error creando Ahora Sesion. El campo reference debe incluir el IdEmpleado");
                    }

                    if (Util.IsBlank(ret.ConfToken.UserSecurity["currentSubReference"]))
                    {
                        throw new System.ArgumentException("Error creando Ahora Sesion. El campo subReference debe incluir el IdDelegacion");
                    }

                    coll.Add("IdAplicacion", AppSettings["ProjectName"].Value);
                    coll.Add("IdEmpleado", Convert.ToInt32(ret.ConfToken.UserSecurity["currentReference"])); 
                    coll.Add("IdDelegacion", Convert.ToInt32(ret.ConfToken.UserSecurity["currentSubReference"])); 

                    if (dm.ExecuteStoredResult("pSGA_PDA_Sesion_LogOut", coll, ref ds, "SQLInstruction,ErrorMsg"))
                    {
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            context.Add(row["SQLInstruction"]);
                        }
                    }
                    else
                    {
                        throw new System.InvalidOperationException(
                                    ((!string.IsNullOrEmpty(dm.ErrorMessage)) ? dm.ErrorMessage : dm.LastException.InnerException.Message),
                                    dm.LastException);
                    }
                }// fin login no es guest
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
            // Logout Correcto
            ret.Success = true;
            return true;
        }
        #endregion

        #region PDAValidaSesion
        /// <summary>
        /// Identifica que la sesión activa en ObriviaPDA se corresponte con una sesion ERP activa.
        /// </summary>
        /// <param name="Entity">Unspecified. Not used.</param>
        /// <param name="ret">Processes return code.</param>
        public static bool PDAValidaSesion(EntityObject Entity, int IdDocSesionJS, ref ProcessHelper ret)
        {
            //Puede ser que al perder internet se pierda la sesion de ERP y no la sesión de obrivia
            BaseCollection coll = new BaseCollection();

            try
            {
                if (!ret.ConfToken.UserSecurity.DefaultVars.ContainsKey("currentIdDocSesion"))
                {
                    // Si no puede obtener el ID de documeto de sesión es que no ha sido lanzado el proceso del afterLogin, es como si no estuviera logueado, así que lo logueamos.
                    ret.WarningMessage = "Los datos de login de servidor y PDA no coinciden. Vuelva a loguearse.";
                    ret.JSCode = "obrivia.nav.execProcess('AfterLogin', '', '', null, null, 'current', false, null);";
                    ret.Success = true;
                    return true; // Se retorna true para que no aparezca el mensaje de nterno en la PDA.
                }

                int idDocSesion;
                int? idDocSesionGeneral = null;
                if (int.TryParse(ret.ConfToken.UserSecurity["currentIdDocSesion"].ToString(), out idDocSesion))
                {
                    idDocSesionGeneral = idDocSesion; 
                }

                if (idDocSesionGeneral == 0 || IdDocSesionJS == 0 || idDocSesionGeneral != IdDocSesionJS)
                {
                    // Si No coinciden es que no ha sido lanzado el proceso del afterLogin, es como si no estuviera logueado, así que lo logueamos.
                    ret.WarningMessage = "Los datos de login de servidor y PDA no coinciden. Vuelva a loguearse.";
                    ret.JSCode = "obrivia.nav.execProcess('AfterLogin', '', '', null, null, 'current', false, null);";
                    ret.Success = true;
                    return true; // Se retorna true para que no aparezca el mensaje de nterno en la PDA.
                }

                // Obtener la cadena de conexión a datos y los datos de conexión de ERP.
                // En las variables de seguridad de Obrivia deben existir las variables de seguridad currentReference con el IdEmpleado usado por ERP y currentSubReference con el
                // IdDelegacion usado en ERP.
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet ds = new DataSet();
                ArrayList context = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

                //SQL Stored Procedure pSGA_PDA_Sesion_Check /IdDocSesion, IdAplicacion, IdEmpleado, IdTerminal, IdMaquina, IdAlmacen/ - Conexión con ERP.
                coll.Add("IdDocSesion", IdDocSesionJS);
                coll.Add("IdAplicacion", AppSettings["ProjectName"].Value);
                coll.Add("IdEmpleado", Convert.ToInt32(ret.ConfToken.UserSecurity["currentReference"]));
                coll.Add("IdTerminal", Convert.ToInt32(ret.ConfToken.UserSecurity["currentTerminal"]));
                coll.Add("IdMaquina", ret.ConfToken.UserSecurity["currentMaquina"].ToString());
                coll.Add("IdAlmacen", Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));

                if (dm.ExecuteStoredResult("pSGA_PDA_Sesion_Check", coll, ref ds, "SQLInstruction,ErrorMsg"))
                {
                    if (string.IsNullOrEmpty(coll["Mensaje"].ToString()) == false)
                    {
                        ret.WarningMessage = coll["Mensaje"].ToString();
                        ret.JSCode = "obrivia.nav.execProcess('AfterLogin', '', '', null, null, 'current', false, null);";
                    }
                    ret.Success = true;
                    return true;
                }
                else
                {
                    throw new System.InvalidOperationException(
                                ((!string.IsNullOrEmpty(dm.ErrorMessage)) ? dm.ErrorMessage : dm.LastException.InnerException.Message),
                                dm.LastException);
                }
            }
            catch (Exception ex)
            {
                //Si no se puede establecer la sesión es que no existe y por tanto se debe volver a loguear en PDA
                ret.Success = true;
                ret.LastException = ex;
                ret.JSCode = "obrivia.nav.execProcess('AfterLogin', '', '', null, null, 'current', false, null);";
                return true; // Se retorna true para que no aparezca el mensaje de nterno en la PDA.
            }
        }
        #endregion
    }
}
