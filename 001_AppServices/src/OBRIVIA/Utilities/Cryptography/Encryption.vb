Option Compare Text

Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Management
Imports AppServices
Imports Resources

Namespace OBRIVIA.Utilities.Cryptography

''' <summary>
''' Encripta y desencripta cadenas de texto.
''' </summary>
Public Class Encryption

#Region " Propiedades "

    Private Shared aCPU_ID As String = getCPU_ID().Substring(8)

#End Region

#Region " Miembros privados "

    Private mAlgorithm As eEncryptAlgorithm
    Private mKey As String
    Private mVector As String
    Private mAlgLin As LinEngine

#End Region

#Region " Propiedades "

    Public Shared Function getCPU_ID() As String
        Dim strCPU_ID As String = String.Empty

        Try
            Dim mc As New ManagementClass(StringTable.GetString0())
            Dim moc As ManagementObjectCollection = mc.GetInstances
            Dim mo As ManagementObject
            For Each mo In moc
                If strCPU_ID = String.Empty Then
                    If mo.Properties(StringTable.GetString1()).Value IsNot Nothing Then
                        strCPU_ID = mo.Properties(StringTable.GetString1()).Value.ToString
                    End If
                End If
            Next
            If strCPU_ID = String.Empty Then
                strCPU_ID = StringTable.GetString2()
            End If
        Catch ex As Exception
            strCPU_ID = StringTable.GetString2()
        End Try
        Return strCPU_ID

    End Function

#End Region

#Region " Metodos Constructores "

    ''' <summary>
    ''' Crea una nueva instancia de Encryption,
    ''' utilizando el algoritmo DES como default. 
    ''' </summary>
    Public Sub New()
        Me.mAlgorithm = eEncryptAlgorithm.Des
        Me.mKey = StringTable.GetString3()
    End Sub 'New

    ''' <summary>
    ''' Crea una nueva instancia de Encryption especificando
    ''' el algoritmo a ser utilizado para encriptar/desencriptar
    ''' </summary>
    ''' <remarks>Si se especifica el algoritmo Lin, debe entonces
    ''' especificar al metodo el parametro Clave Password </remarks>
    Public Sub New(ByVal aAlgorithm As eEncryptAlgorithm)
        Me.mAlgorithm = aAlgorithm
        Select Case Me.mAlgorithm
            Case eEncryptAlgorithm.Des, eEncryptAlgorithm.TripleDes
                Me.mKey = StringTable.GetString3()
            Case eEncryptAlgorithm.Lin
                Me.mAlgLin = New LinEngine()
            Case Else
                Me.mKey = StringTable.GetString4()
        End Select

    End Sub 'New

#End Region

#Region " Propiedades "

    Friend ReadOnly Property GetActiveKey() As String
        Get
            Return Me.mVector
        End Get
    End Property

#End Region

#Region " Metodos Provados "

    Private Function BuildEncryptor() As ICryptoTransform

        Dim oCryptoService As Object

        Select Case Me.mAlgorithm
            Case eEncryptAlgorithm.Des
                oCryptoService = New DESCryptoServiceProvider()

            Case eEncryptAlgorithm.TripleDes
                oCryptoService = New TripleDESCryptoServiceProvider()

            Case eEncryptAlgorithm.Rc2
                oCryptoService = New RC2CryptoServiceProvider()

            Case eEncryptAlgorithm.Rijndael
                oCryptoService = New RijndaelManaged()

            Case Else
                Throw New ArgumentException(StringTable.GetString5())
        End Select
        oCryptoService.Key = System.Text.Encoding.UTF8.GetBytes(Me.mKey)
        oCryptoService.Mode = System.Security.Cryptography.CipherMode.CBC
        If Not Me.mVector = StringTable.GetString8() Then
            oCryptoService.IV = System.Text.Encoding.UTF8.GetBytes(Me.mVector.PadRight(oCryptoService.BlockSize \ 8))
        End If
        Me.mVector = System.Text.Encoding.UTF8.GetString(oCryptoService.IV)

        Return oCryptoService.CreateEncryptor()

    End Function

    ''' <summary>
    ''' Construye y devuelve un objeto ICryptoTransform
    ''' que se necesita para poder desencriptar la cadena de 
    ''' texto original. Se selecciona el algoritmo utilizado
    ''' para encriptarla originalmente.
    ''' </summary>
    Private Function BuildDecryptor() As ICryptoTransform

        Dim oCryptoService As Object

        Select Case Me.mAlgorithm
            Case eEncryptAlgorithm.Des
                oCryptoService = New DESCryptoServiceProvider()

            Case eEncryptAlgorithm.TripleDes
                oCryptoService = New TripleDESCryptoServiceProvider()

            Case eEncryptAlgorithm.Rc2
                oCryptoService = New RC2CryptoServiceProvider()

            Case eEncryptAlgorithm.Rijndael
                oCryptoService = New RijndaelManaged()

            Case Else
                Throw New ArgumentException(StringTable.GetString11())
        End Select
        oCryptoService.Mode = System.Security.Cryptography.CipherMode.CBC

        Return oCryptoService.CreateDecryptor(System.Text.Encoding.UTF8.GetBytes(Me.mKey), System.Text.Encoding.UTF8.GetBytes(Me.mVector.PadRight(oCryptoService.BlockSize \ 8)))

    End Function

    ''' <summary>
    ''' Encripta la cadena de texto original a su equivalente
    ''' con el algoritmo seleccionado
    ''' </summary>
    ''' <param name="aData">Cadena de texto a encriptar</param>
    ''' <returns>Cadena de texto encriptado</returns>
    Public Function Encrypt(ByVal aData As String) _
    As String
        Return EncryptData(aData, aCPU_ID)
    End Function
    Public Function Encrypt(ByVal aData As String, ByVal aKey As String) _
    As String
        Return EncryptData(aData, aKey)
    End Function

    Private Function EncryptData(ByVal aData As String, ByVal aKey As String) _
    As String

        'Declare objects variables
        Dim oMs As MemoryStream = Nothing
        Dim oICrypt As ICryptoTransform = Nothing
        Dim oCs As CryptoStream = Nothing

        Try
            'Check for parameteres 
            If aData Is Nothing OrElse _
            aKey Is Nothing Then
                Return StringTable.GetString8()
            End If

            'Execute Encrypt
            If Me.mAlgorithm = eEncryptAlgorithm.Lin Then
                Return Me.mAlgLin.Encrypt(aData, aKey)
            Else
                'Set key and vector.
                Me.mVector = aKey
                'Put cryptographic algoritm
                oMs = New MemoryStream()
                oICrypt = BuildEncryptor()
                oCs = New CryptoStream(oMs, _
                oICrypt, CryptoStreamMode.Write)
                'Encrypt
                'Write encryption to stream
                Dim bytBuff As Byte() = System.Text.Encoding.UTF8.GetBytes(aData)

                oCs.Write(bytBuff, 0, bytBuff.Length)
                oCs.FlushFinalBlock()
                'return encrypt string
                Return Convert.ToBase64String(oMs.ToArray())
            End If

        Catch ex As Exception
            Throw New InvalidOperationException(StringTable.GetString13(), _
            ex)
        Finally
            If oCs IsNot Nothing Then oCs.Close()
            If oMs IsNot Nothing Then oMs.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Determina si una cadena de texto se encuentra
    ''' Encriptada
    ''' </summary>
    ''' <param name="aData">Cadena de texto a desencriptar.</param>
    Public Function IsEncrypted(ByVal aData As String) _
    As Boolean

        Try
            'No data specified, no raise exception
            If aData Is Nothing OrElse aData.Length = 0 Then
                Return False
            End If

            'Length divisible by 4
            If aData.Length Mod 4 <> 0 Then Return False

            Dim oRegEx As New Regex(StringTable.GetString14())
            If oRegEx.Match(aData).Length > 0 Then Return False

            'All tested OK: decrypt
            DecryptData(aData, aCPU_ID)

            'When no exception, then is encrypted
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Desencripta una cadena de texto.
    ''' </summary>
    ''' <param name="aData">Cadena de texto a desencriptar.</param>
    Public Function DeCrypt(ByVal aData As String) _
    As String
        Return DecryptData(aData, aCPU_ID)
    End Function
    Public Function DeCrypt(ByVal aData As String, ByVal aKey As String) _
    As String
        Return DecryptData(aData, aKey)
    End Function

    Private Function DecryptData(ByVal aData As String, ByVal aKey As String) _
    As String

        'Declare objects variables
        Dim oMs As MemoryStream
        Dim oICrypt As ICryptoTransform
        Dim oCs As CryptoStream
        Dim bytBuff As Byte()

        'Check for parameteres 
        If aData = StringTable.GetString8() Then
            Return StringTable.GetString8()
        End If

        'Reempazar caracteres de reserva
        aData = aData.Replace(StringTable.GetString15(), StringTable.GetString16())
        'Execute Decrypt
        If Me.mAlgorithm = eEncryptAlgorithm.Lin Then
            Return Me.mAlgLin.Decrypt(aData, aKey)
        Else
            Me.mVector = aKey
            'Set the cryptographic algoritm
            oMs = New MemoryStream()
            oICrypt = BuildDecryptor()
            oCs = New CryptoStream(oMs, _
            oICrypt, CryptoStreamMode.Write)

            'Decrypt
            'write decryption to stream
            bytBuff = Convert.FromBase64String(aData)
            Try
                oCs.Write(bytBuff, 0, bytBuff.Length)
            Catch ex As Exception
                Throw New InvalidOperationException(StringTable.GetString17(), ex)
            End Try

            oCs.FlushFinalBlock()
            oCs.Close()
            oCs.Dispose()
            oMs.Dispose()
            Return System.Text.Encoding.UTF8.GetString(oMs.ToArray())
        End If

    End Function

    ''' <summary>
    ''' Desencripta una cadena de texto que puede
    ''' contener caracteres espeiales tipo HTML
    ''' </summary>
    ''' <param name="aData">Cadena de texto a desencriptar.</param>
    ''' <param name="aKey">Clave TPassword.</param>
    ''' <returns>Cadena de texto desencriptado</returns>
    Public Function DeCryptHTML(ByVal aData As String, ByVal aKey As String) As String

        Dim sString As String
        Dim sResult As String

        sString = aData.Replace(StringTable.GetString15(), StringTable.GetString16())
        HttpUtility.HtmlDecode(aData)
        sResult = DecryptData(sString, aKey)
        If Not sResult = StringTable.GetString8() Then
            sResult = Replace(sResult, StringTable.GetString18(), StringTable.GetString19(), 1, -1, CompareMethod.Text)
            sResult = Replace(sResult, StringTable.GetString20(), StringTable.GetString21(), 1, -1, CompareMethod.Text)
            sResult = Replace(sResult, StringTable.GetString22(), StringTable.GetString23(), 1, -1, CompareMethod.Text)
            sResult = Replace(sResult, StringTable.GetString24(), StringTable.GetString25(), 1, -1, CompareMethod.Text)
            sResult = Replace(sResult, StringTable.GetString26(), StringTable.GetString27(), 1, -1, CompareMethod.Text)
            sResult = Replace(sResult, StringTable.GetString28(), StringTable.GetString29(), 1, -1, CompareMethod.Text)
            sResult = Replace(sResult, StringTable.GetString30(), StringTable.GetString31(), 1, -1, CompareMethod.Text)
            sResult = Replace(sResult, StringTable.GetString32(), StringTable.GetString33(), 1, -1, CompareMethod.Text)
            sResult = Replace(sResult, StringTable.GetString34(), StringTable.GetString35(), 1, -1, CompareMethod.Text)
            sResult = Replace(sResult, StringTable.GetString36(), StringTable.GetString37(), 1, -1, CompareMethod.Text)
        End If
        Return sResult

    End Function
    Public Function DeCryptHTML(ByVal aData As String) As String
        Return Me.DeCryptHTML(aData, aCPU_ID)
    End Function

    ''' <summary>
    ''' Encripta una Cadena de texto.
    ''' Preserva caracteres HTML
    ''' </summary>
    ''' <param name="aData">Cadena de texto a encriptar.</param>
    ''' <param name="aKey">TPassword Clave.</param>
    ''' <returns>Cadena de texto encriptada</returns>
    Public Function EncryptHTML(ByVal aData As String, ByVal aKey As String) As String

        'No data specified, no raise exception
        If IsNothing(aData) Then
            aData = StringTable.GetString8()
        Else
            If Not (aData = StringTable.GetString8()) Then
                aData = Replace(aData, StringTable.GetString19(), StringTable.GetString18(), 1, -1, CompareMethod.Text)
                aData = Replace(aData, StringTable.GetString21(), StringTable.GetString20(), 1, -1, CompareMethod.Text)
                aData = Replace(aData, StringTable.GetString23(), StringTable.GetString22(), 1, -1, CompareMethod.Text)
                aData = Replace(aData, StringTable.GetString25(), StringTable.GetString24(), 1, -1, CompareMethod.Text)
                aData = Replace(aData, StringTable.GetString27(), StringTable.GetString26(), 1, -1, CompareMethod.Text)
                aData = Replace(aData, StringTable.GetString29(), StringTable.GetString28(), 1, -1, CompareMethod.Text)
                aData = Replace(aData, StringTable.GetString31(), StringTable.GetString30(), 1, -1, CompareMethod.Text)
                aData = Replace(aData, StringTable.GetString33(), StringTable.GetString32(), 1, -1, CompareMethod.Text)
                aData = Replace(aData, StringTable.GetString35(), StringTable.GetString34(), 1, -1, CompareMethod.Text)
                aData = Replace(aData, StringTable.GetString37(), StringTable.GetString36(), 1, -1, CompareMethod.Text)
            End If
        End If
        Return HttpUtility.HtmlEncode(EncryptData(aData, aKey))

    End Function
    Public Function EncryptHTML(ByVal aData As String) As String
        Return Me.EncryptHTML(aData, aCPU_ID)
    End Function

#End Region

End Class

End Namespace
