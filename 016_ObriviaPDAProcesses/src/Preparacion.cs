/*
 * Runs single steps of a handheld-terminal order preparation and picking flow against the
 * warehouse database, one public static method per step. Most methods build a DataManager on the
 * "DataConnectionString" connection from the caller's security token. They then either call a
 * named stored procedure with a BaseCollection of parameters or run a SQL query and copy columns
 * of its first row into a fresh collection. Every method reports through the ref ProcessHelper: on
 * success it sets Success and Data, and on failure it sets Success false and LastException,
 * returning the same bool. Machine, warehouse and employee values come from the session's
 * DefaultVars. The class keeps no state between calls, so any order of steps is left to the
 * caller. LeerUbicacionOrigen alone opens a MySqlConnection itself instead of going through
 * DataManager.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Runtime.Remoting.Messaging;

using SqlConnection = MySql.Data.MySqlClient.MySqlConnection;
using SqlCommand = MySql.Data.MySqlClient.MySqlCommand;
using SqlParameter = MySql.Data.MySqlClient.MySqlParameter;

using OBRIVIA.Data;
using OBRIVIA.Utilities;
using OBRIVIA.Security;
using OBRIVIA.Objects;
using OBRIVIA.Processing;

using OBRIVIA.Utilities.General;






namespace ObriviaPDA_Processes
{
	/// <summary>
	/// Holds no fields, so concurrent calls share nothing but the database. Callers must check the
	/// returned bool or ret.Success, because exceptions raised inside each method body are caught
	/// and stored in ret.LastException rather than propagated.
	/// </summary>
	public static class Preparacion 
	{



		/// <summary>
		/// Starts work on an order line by calling pSGA_PDA_Trabajo_DatosDetalleOrden with the
		/// order, the order line, the current machine and the current employee reference. On
		/// success, ret.Data is the same Params collection that was passed to the procedure call,
		/// so any values the data layer writes into it reach the caller.
		/// </summary>
		public static bool SGA_PDA_dll_Preparacion_Comenzar(OBRIVIA.Objects.EntityObject Entity, Int32 IdOrden, Int32 IdDocDetalle, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				// A new DataManager is created on every call from the connection entry named
				// "DataConnectionString" and its SQL context, so the connection settings follow
				// whichever user token arrives in ret.
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				// An IdOrden of 0 is rejected before any database work, and the resulting
				// exception is turned into a false return by the catch below.
				if (IdOrden != 0)
				{

					
					// IdTrabajo, EsBulto, IdBultoPicking and IdEstado are all sent as 0, so the
					// procedure starts from an empty state for these fields. IdMaquina and
					// IdEmpleado are read from the session variables currentMaquina and
					// currentReference.
					Params.Add("IdOrden", IdOrden);
					Params.Add("IdMaquina", ret.ConfToken.UserSecurity.DefaultVars["currentMaquina"]);
					Params.Add("IdTrabajo", 0);
					Params.Add("IdDocDetalle", IdDocDetalle);
					Params.Add("EsBulto", 0);
					Params.Add("IdBultoPicking", 0);
					Params.Add("IdEstado", 0);
					Params.Add("IdEmpleado", ret.ConfToken.UserSecurity.DefaultVars["currentReference"]);
					// When the procedure call reports failure, the thrown message prefers the
					// DataManager's ErrorMessage text and otherwise uses the inner exception
					// message of its LastException. The same pattern follows every
					// ExecuteStoredResult and DataTable call in this class.
					if (MyDMan.ExecuteStoredResult("pSGA_PDA_Trabajo_DatosDetalleOrden", Params, ref ds,"SQLInstruction,ErrorMsg"))
					{
						ret.Success = true;
						ret.Data = Params;
						return true;
					}
					else
						throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);
				}
				else
					throw new InvalidOperationException("No existe el trabajo", MyDMan.LastException);

			}
			catch (Exception ex)
			{
				// Failure path shared by every method: the exception is kept for the caller and
				// ret.Data is left as it was.
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}



		/// <summary>
		/// Counts the rows of VPDA_OrdenesCarga_Trabajos that belong to one order and returns the
		/// count as Data["Cuenta"].
		/// </summary>
		public static bool SGA_PDA_dll_Preparacion_Total(OBRIVIA.Objects.EntityObject Entity, Int32 IdOrden, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				DataTable datatable;
				// IdOrden is an Int32, so the text added to the query is only digits and an
				// optional minus sign.
				string SqlInstruction= "SELECT COUNT(IdOrden) Cuenta FROM VPDA_OrdenesCarga_Trabajos WHERE IdOrden = " + IdOrden.ToString();
				Params=new BaseCollection();
				datatable = MyDMan.DataTable(SqlInstruction,null);
			

				
				
				// Cuenta is seeded with 0 before the query result is read. SQL COUNT returns one
				// row even when nothing matches: for example, an order with three rows in the view
				// yields Cuenta 3, and an order with none yields Cuenta 0.
				Params["Cuenta"]=0; 

				if (datatable.Rows.Count!=0)
				{
					
					Params["Cuenta"]=datatable.Rows[0]["Cuenta"]; 
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Moves to the next line of an order through PDA_Trabajo_ProximoDetalleOrden. Unlike the
		/// starting step, it passes the caller's IdTrabajo instead of 0 and sends no employee. An
		/// IdOrden of 0 fails with "No existe la orden".
		/// </summary>
		public static bool SGA_PDA_dll_Preparacion_Continuar(OBRIVIA.Objects.EntityObject Entity, Int32 IdOrden, Int32 IdDocDetalle, Int32 IdTrabajo, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				if (IdOrden != 0)
				{

					
// EsBulto, IdBultoPicking and IdEstado start at 0, and the machine comes from the session's
// currentMaquina.
Params.Add("IdOrden", IdOrden);
Params.Add("IdMaquina", ret.ConfToken.UserSecurity.DefaultVars["currentMaquina"]);
Params.Add("IdTrabajo", IdTrabajo);
Params.Add("IdDocDetalle", IdDocDetalle);
Params.Add("EsBulto", 0);
Params.Add("IdBultoPicking", 0);
Params.Add("IdEstado", 0);
					if (MyDMan.ExecuteStoredResult("PDA_Trabajo_ProximoDetalleOrden", Params, ref ds,"SQLInstruction,ErrorMsg"))
					{
						ret.Success = true;
						ret.Data = Params;
						return true;
					}
					else
						throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);
				}
				else
					throw new InvalidOperationException("No existe la orden", MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Asks PDA_Bulto_CoincideContenido whether two bulto codes match in content.
		/// </summary>
		public static bool SGA_PDA_dll_Bulto_CoincideContenido(OBRIVIA.Objects.EntityObject Entity, String CodBulto1, String CodBulto2, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("CodBulto1", CodBulto1);
Params.Add("CodBulto2", CodBulto2);
// Coincide is seeded with 0, so a caller reading Data["Coincide"] sees 0 unless the data layer
// replaces it.
Params.Add("Coincide", 0);
				if (MyDMan.ExecuteStoredResult("PDA_Bulto_CoincideContenido", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Confirms that a bulto was read at a location for one order line through
		/// PDA_Trabajo_ConfirmaLecturaBulto. The warehouse is taken from the session's
		/// currentAlmacen, not from the arguments.
		/// </summary>
		public static bool SGA_PDA_dll_Trabajo_ConfirmaLecturaBulto(OBRIVIA.Objects.EntityObject Entity, Int32 IdDocDetalle, String CodBulto, String CodUbicacion, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("IdDocDetalle", IdDocDetalle);
Params.Add("CodBulto", CodBulto);
Params.Add("IdAlmacen", ret.ConfToken.UserSecurity.DefaultVars["currentAlmacen"]);
Params.Add("CodUbicacion", CodUbicacion);
				if (MyDMan.ExecuteStoredResult("PDA_Trabajo_ConfirmaLecturaBulto", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Looks up the IdEmbalaje of one bulto in the Bultos table. Unlike the picking lookup
		/// below, a bulto that is not found is reported as a failure rather than returned with the
		/// default empty string.
		/// </summary>
		public static bool SGA_PDA_dll_Embalaje_Bulto(OBRIVIA.Objects.EntityObject Entity, Int32 IdBulto, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				DataTable datatable;
				string SqlInstruction= "SELECT IdEmbalaje FROM Bultos WHERE IdBulto = " + IdBulto.ToString();
				Params=new BaseCollection();
				datatable = MyDMan.DataTable(SqlInstruction,null);
			

				
				
				// The empty default is only visible if the row exists, because the missing-row
				// branch throws.
				Params["IdEmbalaje"]=""; 

				if (datatable.Rows.Count!=0)
				{
					
					Params["IdEmbalaje"]=datatable.Rows[0]["IdEmbalaje"]; 
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Reads the bulto linked to a warehouse job from VPDA_Bulto_Picking and copies IdBulto,
		/// CodBulto, IdEmbalaje and DescripEmbalaje from the first row into Data.
		/// </summary>
		public static bool SGA_PDA_dll_VPDA_Bulto_Picking(OBRIVIA.Objects.EntityObject Entity, Int32 IdTrabajoAlm, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				DataTable datatable;
				string SqlInstruction= "SELECT * FROM VPDA_Bulto_Picking WHERE IdTrabajoAlm = " + IdTrabajoAlm.ToString();
				Params=new BaseCollection();
				datatable = MyDMan.DataTable(SqlInstruction,null);
			

				
				
				// These defaults stay in place when the job has no row: IdBulto 0 and empty
				// strings for the rest. The method still returns true, so callers can tell "no
				// bulto yet" apart from a failure by checking IdBulto against 0.
				Params["IdBulto"]=0; 
				
				Params["CodBulto"]=""; 
				
				Params["IdEmbalaje"]=""; 
				
				Params["DescripEmbalaje"]=""; 

				if (datatable.Rows.Count!=0)
				{
					
					Params["IdBulto"]=datatable.Rows[0]["IdBulto"]; 
					
					Params["CodBulto"]=datatable.Rows[0]["CodBulto"]; 
					
					Params["IdEmbalaje"]=datatable.Rows[0]["IdEmbalaje"]; 
					
					Params["DescripEmbalaje"]=datatable.Rows[0]["DescripEmbalaje"]; 

				}
				ret.Success = true;
				ret.Data = Params;
				return true;

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Assigns a bulto and packaging to a job through PDA_Trabajo_EstableceBultoPicking.
		/// IdBulto and CodEmbalaje are typed as object and passed through unchanged, so values
		/// coming from earlier Data collections, such as the picking lookup above, can be fed
		/// straight in.
		/// </summary>
		public static bool SGA_PDA_dll_trabajo_estabbultopicking(OBRIVIA.Objects.EntityObject Entity, Int32 IdTrabajo, System.Object IdBulto, System.Object CodEmbalaje, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("IdAlmacen", ret.ConfToken.UserSecurity.DefaultVars["currentAlmacen"]);
Params.Add("IdTrabajo", IdTrabajo);
Params.Add("IdBulto", IdBulto);
// The CodEmbalaje argument is sent under the key IdEmbalaje.
Params.Add("IdEmbalaje", CodEmbalaje);
				if (MyDMan.ExecuteStoredResult("PDA_Trabajo_EstableceBultoPicking", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Calls pda_trabajo_reordenar for one job, with IdTrabajo as the only parameter.
		/// </summary>
		public static bool SGA_PDA_dll_trabajo_reordenar(OBRIVIA.Objects.EntityObject Entity, Int32 IdTrabajo, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("IdTrabajo", IdTrabajo);
				if (MyDMan.ExecuteStoredResult("pda_trabajo_reordenar", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Calls pda_trabajo_siguientedetallesalida for one order line, with IdDocDetalle as the
		/// only parameter.
		/// </summary>
		public static bool SGA_PDA_dll_trabajo_sigdetallesalida(OBRIVIA.Objects.EntityObject Entity, Int32 IdDocDetalle, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("IdDocDetalle", IdDocDetalle);
				if (MyDMan.ExecuteStoredResult("pda_trabajo_siguientedetallesalida", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Calls pda_trabajo_buscanuevaubicacion for one order line, with IdDocDetalle as the only
		/// parameter.
		/// </summary>
		public static bool SGA_PDA_dll_trabajo_buscanuevaubicacion(OBRIVIA.Objects.EntityObject Entity, Int32 IdDocDetalle, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("IdDocDetalle", IdDocDetalle);
				if (MyDMan.ExecuteStoredResult("pda_trabajo_buscanuevaubicacion", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Returns the destination warehouse and destination location of a warehouse job, read by
		/// two separate single-column queries on Trabajos_Almacen_Detalle.
		/// </summary>
		public static bool SGA_PDA_dll_IdAlmacen_IdUbicacion(OBRIVIA.Objects.EntityObject Entity, Int32 IdTrabajo, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				DataTable datatable;
				string SqlInstruction= "SELECT TOP 1 IdAlmacenDestino as IdAlmacenDestino FROM Trabajos_Almacen_Detalle WHERE IdTrabajoAlm = " + IdTrabajo.ToString();
				Params=new BaseCollection();
				datatable = MyDMan.DataTable(SqlInstruction,null);
			

				
				
				// Both values start at -1. Each query fills only its own value, so a job with no
				// detail rows comes back as -1/-1 with Success true, and -1 is the caller's "not
				// found" marker.
				Params["IdAlmacenDestino"]=-1; 
				
				Params["IdUbicacionDestino"]=-1; 

				if (datatable.Rows.Count!=0)
				{
					
					Params["IdAlmacenDestino"]=datatable.Rows[0]["IdAlmacenDestino"]; 

				}

				
				// The same table and filter are queried a second time, with the result going into
				// the same DataTable variable, so the first result must be copied into Params
				// before this line runs.
				SqlInstruction= "SELECT TOP 1 IdUbicacionDestino as IdUbicacionDestino FROM Trabajos_Almacen_Detalle WHERE IdTrabajoAlm = " + IdTrabajo.ToString();
				datatable = MyDMan.DataTable(SqlInstruction,null);
			

				

				if (datatable.Rows.Count!=0)
				{
					
					Params["IdUbicacionDestino"]=datatable.Rows[0]["IdUbicacionDestino"]; 

				}

				ret.Success = true;
				ret.Data = Params;
				return true;

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Validates a scanned location code for an order through PDA_Trabajo_Picking_Validar, with
		/// both machine and warehouse taken from the session.
		/// </summary>
		public static bool SGA_PDA_dll_Trabajo_Picking_Validar(OBRIVIA.Objects.EntityObject Entity, String CodUbicacion, Int32 IdOrden, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("IdMaquina", ret.ConfToken.UserSecurity.DefaultVars["currentMaquina"]);
Params.Add("IdAlmacen", ret.ConfToken.UserSecurity.DefaultVars["currentAlmacen"]);
Params.Add("CodUbicacion", CodUbicacion);
Params.Add("IdOrden", IdOrden);
				if (MyDMan.ExecuteStoredResult("PDA_Trabajo_Picking_Validar", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Asks PDA_Ubicacion_BultoLiquidar about the bulto to be cleared for an order line at a
		/// location.
		/// </summary>
		public static bool SGA_PDA_ubicacion_bultoliquidar(OBRIVIA.Objects.EntityObject Entity, Int32 IdDocDetalle, String CodUbicacion, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("IdDocDetalle", IdDocDetalle);
Params.Add("CodUbicacion", CodUbicacion);
// LiquidarBulto, CodBultoLiquidar and IdBultoLiquidar are seeded with 0, "" and 0, so Data carries
// these keys even if the data layer leaves them unchanged.
Params.Add("LiquidarBulto", 0);
Params.Add("CodBultoLiquidar", "");
Params.Add("IdBultoLiquidar", 0);
				if (MyDMan.ExecuteStoredResult("PDA_Ubicacion_BultoLiquidar", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Validates a picking read for an order line at a location through
		/// PDA_Trabajo_ValidaLecturaPicking.
		/// </summary>
		public static bool SGA_PDA_dll_trabajo_validalecturapicking(OBRIVIA.Objects.EntityObject Entity, Int32 IdDocDetalle, String CodUbicacion, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("IdDocDetalle", IdDocDetalle);
// Every field after IdDocDetalle, apart from IdAlmacen and CodUbicacion, is seeded with 0 or an
// empty string. Callers can therefore read LecturaOK, IdArticulo, Descrip, Lote, LoteOK, P1 and
// DescP1 from Data without checking whether the keys exist.
Params.Add("LecturaOK", 0);
Params.Add("IdAlmacen", ret.ConfToken.UserSecurity.DefaultVars["currentAlmacen"]);
Params.Add("CodUbicacion", CodUbicacion);
Params.Add("Lectura", "");
Params.Add("IdArticulo", "");
Params.Add("Descrip", "");
Params.Add("Lote", "");
Params.Add("LoteOK", 0);
Params.Add("P1", "");
Params.Add("DescP1", "");
				if (MyDMan.ExecuteStoredResult("PDA_Trabajo_ValidaLecturaPicking", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Builds the named parameters shared by the bulto queries in SGA_PDA_dll_TotalBultos,
		/// replacing null with an empty string. For example, a null Lote becomes "", which matches
		/// rows whose NumLote is NULL, because the queries compare ISNULL(NumLote, '') with it. A
		/// new list is returned on each call, so a caller can add to it without affecting other
		/// queries.
		/// </summary>
		private static List<DbParameter> ParametrosBultos(String IdArticulo, String CodUbicacion, System.Object Lote)
		{
			List<DbParameter> SqlParams = new List<DbParameter>();
			SqlParams.Add(new SqlParameter("@IdArticulo", IdArticulo ?? ""));
			SqlParams.Add(new SqlParameter("@CodUbicacion", CodUbicacion ?? ""));
			SqlParams.Add(new SqlParameter("@Lote", Lote != null ? Lote.ToString() : ""));
			return SqlParams;
		}




		/// <summary>
		/// Counts the bultos that can serve a pick and returns the count as TotalBultos. It also
		/// returns codbarras1 of one matching bulto when the count is not zero.
		/// </summary>
		public static bool SGA_PDA_dll_TotalBultos(OBRIVIA.Objects.EntityObject Entity, String IdArticulo, String CodUbicacion, Int32 Cantidad, System.Object Lote, Int32 IdBulto, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				DataTable datatable;
				string SqlInstruction="";
				// A bulto matches when it is in IdEstado 2, it is in the session warehouse, its
				// location code equals CodUbicacion, it holds the article with at least Cantidad
				// units on a detail line, and its lot equals Lote. A non-zero IdBulto narrows the
				// count to that single bulto. For example, with Cantidad 5, a detail line holding
				// 3 units is not counted.
				if (IdBulto!=0) 
				{
					SqlInstruction= "SELECT COUNT(1) as TotalBultos FROM Bultos_Detalle BD INNER JOIN Bultos B ON B.IdBulto = BD.IdBulto INNER JOIN Almacen_Ubicaciones AU ON AU.IdAlmacen = B.IdAlmacen AND AU.IdUbicacion = B.IdUbicacion  WHERE B.IdEstado = 2 AND BD.IdArticulo = @IdArticulo AND B.IdAlmacen = " + ret.ConfToken.UserSecurity.DefaultVars["currentAlmacen"] + " AND AU.Codigo = @CodUbicacion AND BD.Cantidad >= " + Cantidad.ToString() + " AND ISNULL(NumLote, '') = @Lote AND B.IdBulto = " + IdBulto.ToString();
				}
				else 
				{
					SqlInstruction= "SELECT COUNT(1) as TotalBultos FROM Bultos_Detalle BD INNER JOIN Bultos B ON B.IdBulto = BD.IdBulto INNER JOIN Almacen_Ubicaciones AU ON AU.IdAlmacen = B.IdAlmacen AND AU.IdUbicacion = B.IdUbicacion  WHERE B.IdEstado = 2 AND BD.IdArticulo = @IdArticulo AND B.IdAlmacen = " + ret.ConfToken.UserSecurity.DefaultVars["currentAlmacen"] + " AND AU.Codigo = @CodUbicacion AND BD.Cantidad >= " + Cantidad.ToString() + " AND ISNULL(NumLote, '') = @Lote";
				}
				Params=new BaseCollection();
				datatable = MyDMan.DataTable(SqlInstruction, ParametrosBultos(IdArticulo, CodUbicacion, Lote));
			

				
				
				Params["TotalBultos"]=0; 
				// The count query always returns one row, and this value replaces the 0 set just
				// above. If the table came back without rows, indexing Rows[0] would throw and the
				// catch would report failure.
				Params["TotalBultos"]=datatable.Rows[0]["TotalBultos"]; //Count
				Params["codbarras1"]=""; 



				
				// The count can come back as a 64-bit integer, which Convert.ToInt32 accepts. With
				// a count of 0, the second query is skipped and codbarras1 stays "".
				if (Convert.ToInt32(Params["TotalBultos"])!=0) 
				{


					// The filter repeats the counting query so that the barcode belongs to one of
					// the bultos just counted. The IdBulto condition is written here as a
					// parameter rather than as literal text.
					SqlInstruction= "SELECT top 1 b.codbarras1 FROM Bultos_Detalle BD INNER JOIN Bultos B ON B.IdBulto = BD.IdBulto INNER JOIN Almacen_Ubicaciones AU ON AU.IdAlmacen = B.IdAlmacen AND AU.IdUbicacion = B.IdUbicacion  WHERE B.IdEstado = 2 AND BD.IdArticulo = @IdArticulo AND B.IdAlmacen = " + ret.ConfToken.UserSecurity.DefaultVars["currentAlmacen"] + " AND AU.Codigo = @CodUbicacion AND BD.Cantidad >= " + Cantidad.ToString() + " AND ISNULL(NumLote, '') = @Lote" + (IdBulto != 0 ? " AND B.IdBulto = @IdBulto" : "");
				
					List<DbParameter> BultoParams = ParametrosBultos(IdArticulo, CodUbicacion, Lote);
					// @IdBulto is always added. The query text only references it when IdBulto is
					// not 0.
					BultoParams.Add(new SqlParameter("@IdBulto", IdBulto));
					datatable = MyDMan.DataTable(SqlInstruction, BultoParams);
				

				
				
					Params["codbarras1"]=datatable.Rows[0]["codbarras1"]; 
				}
				ret.Success = true;
				ret.Data = Params;
				return true;

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Confirms a picking read through PDA_Trabajo_ConfirmaLecturaPicking. The arguments carry
		/// the scanned location, barcode, article, lot, P1 and quantity, the bulto to clear and the
		/// job. Lot, P1 and quantity are typed as object and passed through unchanged.
		/// </summary>
		public static bool SGA_PDA_dll_trabajo_conflectpicking(OBRIVIA.Objects.EntityObject Entity, Int32 IdDocDetalle, String CodUbicLectura, String CodBarrasLectura, String ArticuloBultoLectura, System.Object LoteLectura, System.Object P1Lectura, System.Object CantidadLectura, Int32 IdBultoLiquidar, Int32 IdTrabajo, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("IdDocDetalle", IdDocDetalle);
Params.Add("IdAlmacen", ret.ConfToken.UserSecurity.DefaultVars["currentAlmacen"]);
Params.Add("CodUbicLectura", CodUbicLectura);
Params.Add("CodBarrasLectura", CodBarrasLectura);
Params.Add("ArticuloBultoLectura", ArticuloBultoLectura);
Params.Add("LoteLectura", LoteLectura);
Params.Add("P1Lectura", P1Lectura);
Params.Add("CantidadLectura", CantidadLectura);
Params.Add("IdBultoLiquidar", IdBultoLiquidar);
Params.Add("IdTrabajo", IdTrabajo);
Params.Add("TodosRecogidos", 0);
				if (MyDMan.ExecuteStoredResult("PDA_Trabajo_ConfirmaLecturaPicking", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Calls pda_siguientes_pickingsalida with the warehouse job, the current and next document
		/// ids, and a location code that is passed through as an object.
		/// </summary>
		public static bool SGA_PDA_dll_siguientes_pickingsalida(OBRIVIA.Objects.EntityObject Entity, Int32 IdTrabajoAlm, Int32 IdDoc, Int32 IdDocSiguiente, System.Object CodigoUbic, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			 BaseCollection Params = new BaseCollection();
			

			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString",false,ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				
Params.Add("IdTrabajoAlm", IdTrabajoAlm);
Params.Add("IdDoc", IdDoc);
Params.Add("IdDocSiguiente", IdDocSiguiente);
Params.Add("CodigoUbic", CodigoUbic);
				if (MyDMan.ExecuteStoredResult("pda_siguientes_pickingsalida", Params, ref ds,"SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}


		/// <summary>
		/// Closes picking for one order line through PDA_Trabajo_Picking_Finalizar, using the same
		/// call-and-report pattern as the other procedure steps.
		/// </summary>
		public static bool TrabajoPickingFinalizar(OBRIVIA.Objects.EntityObject Entity, Int32 IdDocDetalle, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{
			BaseCollection Params = new BaseCollection();


			try
			{
				OBRIVIA.Data.DataManager MyDMan = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
				DataSet ds = new DataSet();
				ArrayList SQLPath = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

				Params.Add("IdDocDetalle", IdDocDetalle);
				if (MyDMan.ExecuteStoredResult("PDA_Trabajo_Picking_Finalizar", Params, ref ds, "SQLInstruction,ErrorMsg"))
				{
					ret.Success = true;
					ret.Data = Params;
					return true;
				}
				else
					throw new InvalidOperationException(!string.IsNullOrEmpty(MyDMan.ErrorMessage) ? MyDMan.ErrorMessage : MyDMan.LastException.InnerException.Message, MyDMan.LastException);
				

			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

		}




		/// <summary>
		/// Checks a scanned source location through the stored procedure
		/// pSGA_PDA_LeerUbicacionOrigen. On success it returns a display line and the code itself
		/// in Data. It works directly on a MySqlConnection built from MainDataConnString, not on
		/// the DataConnectionString entry used by the other methods.
		/// </summary>
		public static bool LeerUbicacionOrigen(OBRIVIA.Objects.EntityObject Entity, string Codigo, ref OBRIVIA.Processing.ProcessManager.ProcessHelper ret)
		{

			try
			{
				
				BaseCollection Params = new BaseCollection();

				SqlConnection con = null;
				// The connection is opened here and closed by hand on both the invalid-location
				// path and the success path.
				con = new SqlConnection(ret.ConfToken.UserSecurity.ConnectionStrings.MainDataConnString);
				con.Open();
				string procedureName = "pSGA_PDA_LeerUbicacionOrigen"; 
				SqlCommand cmd = new SqlCommand(procedureName, con);
				cmd.CommandType = CommandType.StoredProcedure;
				
				cmd.Parameters.AddWithValue("@CodBarrasUbic", Codigo); 

				
				
				// A string output parameter must be given a declared type and size to receive a
				// value. Here it is VarChar with room for 255 characters.
				SqlParameter Param_DescUbicResult = cmd.Parameters.AddWithValue("@DescUbicResult", ""); 
				Param_DescUbicResult.MySqlDbType = MySql.Data.MySqlClient.MySqlDbType.VarChar;
				Param_DescUbicResult.Size = 255;
				Param_DescUbicResult.Direction = ParameterDirection.Output; 

				// @Result is the only value that decides validity: 0 means the location is
				// rejected, and any other value means it is accepted.
				cmd.Parameters.AddWithValue("@Result", 0).Direction = ParameterDirection.Output;
				cmd.ExecuteNonQuery();
				int success = Convert.ToInt32(cmd.Parameters["@Result"].Value);
				// The connection is closed before throwing, and the catch then turns the
				// "Ubicación no válida" message into a false return.
				if (success == 0)
				{
					con.Close();
					con.Dispose();
					throw new InvalidOperationException("Ubicación no válida: " + Codigo);
				}
				
				string DescrUbica = "";
				// Convert.ToString returns an empty string for null and DBNull, so a location
				// without a description leaves DescrUbica as "".
				if (!string.IsNullOrEmpty(Convert.ToString(Param_DescUbicResult.Value))) 
					
					DescrUbica = Convert.ToString(Param_DescUbicResult.Value);

				// For example, code A01 with description Pasillo 1 yields "Ubicación leida :
				// A01-Pasillo 1". With no description, it yields "Ubicación leida : A01-".
				Params.Add("UbicLeida", "Ubicación leida : " + Codigo + "-" + DescrUbica);
				Params.Add("CodUbicLeida", Codigo);

				ret.Data = Params;
				con.Close();
				con.Dispose();
			}
			catch (Exception ex)
			{
				ret.Success = false;
				ret.LastException = ex;
				return false;
			}

			// Success is set after the try block, so it is only reached when the whole body
			// finished without an exception.
			ret.Success = true;
			return true;

		}




	}

}
