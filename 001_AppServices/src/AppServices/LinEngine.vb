Option Compare Text

Imports System.Text
Imports Resources

Namespace AppServices
''' <summary>
''' Encripta e Desencripta cadenas de texto utilizando el
''' algoritmo de encriptacion Lin.
''' </summary>
Friend Class LinEngine

#Region " Miembros privados "
    ''' <summary>
    ''' Group length for the odd-numbered groups that EncriptarPaso2 and DecriptarPaso2 walk.
    ''' SetMultiplicadores sets it to a value in 1..7 from the first key pair.
    ''' </summary>
    Private mMulti1 As Integer
    ''' <summary>
    ''' Group length for the even-numbered groups, in 1..7, from the second key pair. mMulti1 +
    ''' mMulti2 is the length of one full odd/even cycle.
    ''' </summary>
    Private mMulti2 As Integer
    ''' <summary>
    ''' Shift added to, or subtracted from, every character code of an odd-numbered group. It lies
    ''' in 1..41 and comes from the third key pair.
    ''' </summary>
    Private mMulti3 As Integer
    ''' <summary>
    ''' Shift for the even-numbered groups, in 1..41, from the fourth key pair. All four fields are
    ''' recomputed on every Encrypt or Decrypt call and are read by the private steps, so those
    ''' steps must run after SetMultiplicadores.
    ''' </summary>
    Private mMulti4 As Integer
#End Region

#Region " Metodos Publicos "

    ''' <summary>
    ''' Encripta una cadena de texto usada el algoritmo de encriptacion Lin.
    ''' </summary>
    ''' <param name="Dato">cadena a encriptar</param>
    ''' <param name="Clave">clave</param>
    Public Function Encrypt(ByVal Dato As String, ByVal Clave As String) As String

        ' The text is cut into outer chunks, and each chunk goes through EncriptarPaso1 and then
        ' EncriptarPaso2. The encoded pieces are joined in their original order.
        Dim sResultado As String
        Try
            SetMultiplicadores(Clave)
            If HayMultiplicadores() Then
                Dim sBuilder As New StringBuilder()
                Dim valorN As Long
                Dim posY As Long
                ' valorN is the largest multiple of 2*(mMulti1+mMulti2) not above 200000, e.g.
                ' mMulti1=6 and mMulti2=6 give 200000 \ 24 = 8333, times 24 = 199992. Because it
                ' is a whole number of cycles, every chunk restarts the odd/even alternation at a
                ' group boundary.
                valorN = CLng((200000 \ ((Me.mMulti1 + Me.mMulti2) * 2)) * (Me.mMulti1 + Me.mMulti2) * 2)
                posY = CLng(Dato.Length)
                ' The loop runs to posY inclusive, so when the length is an exact multiple of
                ' valorN a last zero-length chunk is passed on. The IIf picks Dato.Length - i for
                ' a shorter final chunk.
                For i As Long = 0 To posY Step valorN
                    sBuilder.Append(EncriptarPaso1(Dato.Substring(CInt(i), CInt(IIf(i + valorN <= Dato.Length, valorN, Dato.Length - i))), Clave))
                Next
                sResultado = sBuilder.ToString()
            Else
                ' Reached only when some multiplier is zero, and the result is then
                ' StringTable.GetString8() instead of an encoding of Dato.
                sResultado = StringTable.GetString8()
            End If

        Catch ex As Exception
            ' Any failure is rethrown as InvalidOperationException with StringTable.GetString38
            ' prefixed to the inner message, including a Nothing Dato or a key that PadR cannot
            ' pad. Inner steps wrap the same way, so the messages nest.
            Throw New InvalidOperationException(StringTable.GetString38() & ex.Message, ex)
        End Try

        Return sResultado

    End Function

    ''' <summary>
    ''' Desencripta una cadena de texto usada el algoritmo de encriptacion Lin.
    ''' </summary>
    ''' <param name="Dato">cadena a desencriptar</param>
    ''' <param name="Clave">clave</param>
    Public Function Decrypt(ByVal Dato As String, ByVal Clave As String) As String

        Dim sResultado As String

        Try
            ' The key must be the same one given to Encrypt, so that the four multipliers come out
            ' identical. Those multipliers fix valorN and the group boundaries.
            SetMultiplicadores(Clave)
            If HayMultiplicadores() Then
                Dim sBuilder As New StringBuilder()
                Dim valorN As Long
                Dim posY As Long
                ' Same chunk size as in Encrypt, applied here to the encoded text.
                valorN = CLng((200000 \ ((Me.mMulti1 + Me.mMulti2) * 2)) * (Me.mMulti1 + Me.mMulti2) * 2)
                posY = CLng(Dato.Length)
                For i As Long = 0 To posY Step valorN
                    ' Chunks are decoded independently and joined in order.
                    sBuilder.Append(DecriptarPaso1(Dato.Substring(CInt(i), CInt(IIf(i + valorN <= Dato.Length, valorN, Dato.Length - i))), Clave))
                Next
                sResultado = sBuilder.ToString()
            Else
                sResultado = StringTable.GetString8()
            End If

        Catch ex As Exception
            Throw New InvalidOperationException(StringTable.GetString39() & ex.Message, ex)
        End Try

        Return sResultado

    End Function

#End Region

#Region " Metodos Privados "

    ''' <summary>
    ''' Preprocesa el dato a encriptar y llama a la
    ''' rutina que procesa el encriptado lin
    ''' </summary>
    ''' <param name="Dato">cadena a encriptar</param>
    ''' <param name="Clave">clave</param>
    Private Function EncriptarPaso1(ByVal Dato As String, ByVal Clave As String) As String

        Dim sResultado As String

        Try
            Dim sBuilder As New StringBuilder()
            Dim valorN As Long

            ' Second level of chunking with the same rule and a limit of 2000, e.g.
            ' mMulti1+mMulti2 = 7 gives 2000 \ 14 = 142, times 14 = 1988.
            valorN = CLng((2000 \ ((Me.mMulti1 + Me.mMulti2) * 2)) * (Me.mMulti1 + Me.mMulti2) * 2)
            ' Shorter input goes to EncriptarPaso2 whole. The loop below stops at Length - 1, so
            ' unlike Encrypt it never produces an empty piece.
            If Dato.Length >= valorN Then
                For i As Integer = 0 To Dato.Length - 1 Step CInt(valorN)
                    sBuilder.Append(EncriptarPaso2(Dato.Substring(i, CInt(IIf(i + valorN <= Dato.Length, valorN, Dato.Length - i))), Clave))
                Next
            Else
                sBuilder.Append(EncriptarPaso2(Dato, Clave))
            End If
            sResultado = sBuilder.ToString()

        Catch ex As Exception
            Throw New InvalidOperationException(StringTable.GetString40() & ex.Message, ex)
        End Try

        Return sResultado

    End Function

    ''' <summary>
    ''' Encripta la cadena de texto usada el algoritmo de encriptacion Lin.
    ''' </summary>
    ''' <param name="Dato">cadea a encriptar</param>
    ''' <param name="Clave">clave</param>
    Private Function EncriptarPaso2(ByVal Dato As String, ByVal Clave As String) As String

        Dim sResultado As String

        Try
            Dim sBuilder As New StringBuilder()
            Dim lLg As Long
            Dim lRg As Long
            Dim bSaveVal As Boolean
            Dim sTmp As String

            ' Under Option Compare Text this equality with StringTable.GetString8 is a text
            ' comparison, not an ordinal one.
            If Dato = StringTable.GetString8() Then
                sResultado = StringTable.GetString8()
            Else
                lLg = CLng(Dato.Length)
                If lLg = 0 Then
                    sResultado = StringTable.GetString8()
                Else
                    ' The walk starts at 1-based position 1 with an odd group. For example, with
                    ' mMulti1=2 and mMulti2=3, positions 1-2 get mMulti3, 3-5 get mMulti4, and 6-7
                    ' get mMulti3 again.
                    bSaveVal = True
                    lRg = 1
                    Do While lRg <= lLg
                        If bSaveVal Then
                            ' Mid returns fewer characters, or none, when the group runs past the
                            ' end, so the last group may be short.
                            sTmp = Mid(Dato, CInt(lRg), Me.mMulti1)
                            sBuilder.Append(Multiplicar(sTmp, Me.mMulti3))
                        Else
                            sTmp = Mid(Dato, CInt(lRg), Me.mMulti2)
                            sBuilder.Append(Multiplicar(sTmp, Me.mMulti4))
                        End If


                        If bSaveVal Then
                            lRg = lRg + Me.mMulti1
                        Else
                            lRg = lRg + Me.mMulti2
                        End If
                        ' Toggling after advancing keeps each group length paired with its own
                        ' shift. Each group advances by the same length it was read with.
                        bSaveVal = Not (bSaveVal)
                    Loop
                    ' Only this level encodes to hex, through StrToHex. EncriptarPaso1 and Encrypt
                    ' only concatenate its results.
                    sResultado = StrToHex(sBuilder.ToString())
                End If
            End If

        Catch ex As Exception
            Throw New InvalidOperationException(StringTable.GetString38() & ex.Message, ex)
        End Try

        Return sResultado

    End Function

    ''' <summary>
    ''' Preprocesa el dato a desencriptar y llama a la
    ''' rutina que procesa el desencriptado lin.
    ''' </summary>
    ''' <param name="Dato">cadena a desencriptar</param>
    ''' <param name="Clave">clave</param>
    Private Function DecriptarPaso1(ByVal Dato As String, ByVal Clave As String) As String

        Dim sResultado As String

        Try
            Dim sBuilder As New StringBuilder()
            Dim valorN As Long

            ' Same 2000-based chunk size as in EncriptarPaso1, applied to the encoded text.
            valorN = CLng((2000 \ ((Me.mMulti1 + Me.mMulti2) * 2)) * (Me.mMulti1 + Me.mMulti2) * 2)
            If Dato.Length >= valorN Then
                For i As Integer = 0 To Dato.Length - 1 Step CInt(valorN)
                    sBuilder.Append(DecriptarPaso2(Dato.Substring(i, CInt(IIf(i + valorN <= Dato.Length, valorN, Dato.Length - i))), Clave))
                Next
            Else
                sBuilder.Append(DecriptarPaso2(Dato, Clave))
            End If
            sResultado = sBuilder.ToString()

        Catch ex As Exception
            Throw New InvalidOperationException(StringTable.GetString41() & ex.Message, ex)
        End Try

        Return sResultado

    End Function


    ''' <summary>
    ''' Desencripta la cadena de texto usada el algoritmo de encriptacion Lin.
    ''' </summary>
    ''' <param name="Dato">cadena a desencriptar</param>
    ''' <param name="Clave">clave</param>
    Private Function DecriptarPaso2(ByVal Dato As String, ByVal Clave As String) As String

        Dim sResultado As String

        Try
            Dim sBuilder As New StringBuilder()
            Dim lLg As Long
            Dim lRg As Long
            Dim bSaveVal As Boolean
            Dim sTmp As String

            If Dato = StringTable.GetString8() Then
                sResultado = StringTable.GetString8()
            Else
                ' The hex is decoded back to shifted characters before the group walk, reversing
                ' the last step of EncriptarPaso2.
                Dato = HexToStr(Dato)
                lLg = CLng(Dato.Length)
                If lLg = 0 Then
                    sResultado = StringTable.GetString8()
                Else
                    bSaveVal = True
                    lRg = 1
                    Do While lRg <= lLg
                        If bSaveVal Then
                            sTmp = Mid(Dato, CInt(lRg), Me.mMulti1)
                            ' Dividir undoes Multiplicar with the same shift, so the group
                            ' boundaries must match those used for encryption exactly.
                            sBuilder.Append(Dividir(sTmp, Me.mMulti3))
                        Else
                            sTmp = Mid(Dato, CInt(lRg), Me.mMulti2)
                            sBuilder.Append(Dividir(sTmp, Me.mMulti4))
                        End If


                        If bSaveVal Then
                            lRg = lRg + Me.mMulti1
                        Else
                            lRg = lRg + Me.mMulti2
                        End If
                        bSaveVal = Not (bSaveVal)
                    Loop
                    ' There is no hex step on the way out. The unshifted characters are returned
                    ' directly.
                    sResultado = sBuilder.ToString()
                End If
            End If

        Catch ex As Exception
            Throw New InvalidOperationException(StringTable.GetString42() & ex.Message, ex)
        End Try

        Return sResultado

    End Function


    ''' <summary>
    ''' A partir de la cadena clave obtiene sus
    ''' multiplicadores para la encriptacion.
    ''' </summary>
    ''' <param name="Key">clave</param>
    Private Sub SetMultiplicadores(ByVal Key As String)

        Try
            Dim sBuilder As New StringBuilder()
            Dim sHash As String


            ' The key is forced to exactly 8 characters and split into four pairs. Each pair's two
            ' character codes are written as decimal text and joined, e.g. key "ab" gives
            ' "abababab", and the pair "ab" gives "97" & "98" = 9798.
            sHash = PadR(Key, 8)
            Dim i As Integer
            Dim j As Integer
            i = 0
            For j = 0 To 1
                sBuilder.Append(CStr(Asc(sHash.Substring(i + j, 1))))
            Next
            ' With 9798, mMulti1 = 9798 Mod 8 = 6. Since every pair of "abababab" is "ab", mMulti2
            ' is also 6, and mMulti3 = mMulti4 = 9798 Mod 42 = 12.
            MultiplicadorA1(CLng(sBuilder.ToString()))
            sBuilder.Clear()

            i = i + 2
            For j = 0 To 1
                sBuilder.Append(CStr(Asc(sHash.Substring(i + j, 1))))
            Next
            MultiplicadorA2(CLng(sBuilder.ToString()))
            ' Clear is needed between pairs, otherwise the digits of the previous pair would
            ' prefix the next number.
            sBuilder.Clear()

            i = i + 2
            For j = 0 To 1
                sBuilder.Append(CStr(Asc(sHash.Substring(i + j, 1))))
            Next
            MultiplicadorA3(CLng(sBuilder.ToString()))
            sBuilder.Clear()

            i = i + 2
            For j = 0 To 1
                sBuilder.Append(CStr(Asc(sHash.Substring(i + j, 1))))
            Next
            MultiplicadorA4(CLng(sBuilder.ToString()))

        Catch ex As Exception
            ' An empty or Nothing key fails inside PadR and ends up here, wrapped again with
            ' StringTable.GetString43.
            Throw New InvalidOperationException(StringTable.GetString43() & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Utilizando el numero que se pasa como argumento,
    ''' completa repitiendo la cadena dejandola con
    ''' el tamano que se requiere.
    ''' </summary>
    ''' <param name="Value">cadena</param>
    ''' <param name="Size">tamano requerido</param>
    Private Function PadR(ByVal Value As String, ByVal Size As Integer) As String

        Dim sResultado As String

        Try
            Dim iCount As Integer

            ' Longer values are cut to Size, and shorter ones are repeated until they fill it.
            If Value.Length = Size Then
                sResultado = Value
            ElseIf Value.Length > Size Then
                sResultado = Value.Substring(0, Size)
            Else
                iCount = 1
                Dim sBuilder As New StringBuilder()

                sBuilder.Append(Value)
                ' iCount grows by Value.Length per extra copy. For "abc" with Size 8 it goes 1, 4,
                ' 7, 10, appending three more copies for 12 characters, which are cut to
                ' "abcabcab".
                Do While iCount <= Size AndAlso Value.Length > 0
                    sBuilder.Append(Value)
                    iCount = iCount + Value.Length
                Loop
                ' For an empty Value the loop never runs, and Substring(0, Size) on an empty
                ' builder throws, so an empty key fails instead of yielding zero multipliers.
                sResultado = sBuilder.ToString().Substring(0, Size)
            End If

        Catch ex As Exception
            Throw New InvalidOperationException(StringTable.GetString44() & ex.Message, ex)
        End Try

        Return sResultado

    End Function

    ''' <summary>
    ''' Obtiene el primer multiplicador
    ''' </summary>
    ''' <param name="Value">numero entre 0 y 7</param>
    Private Sub MultiplicadorA1(ByVal Value As Long)

        If Value < 0 Then Value = Value * -1
        Value = Value Mod 8
        ' Mod 8 gives 0..7, and mapping 0 to 1 keeps the group length in 1..7, so the walk in
        ' EncriptarPaso2 always advances.
        If Value = 0 Then Value = 1
        Me.mMulti1 = CInt(Value)

    End Sub

    ''' <summary>
    ''' Obtiene el segundo multiplicador
    ''' </summary>
    ''' <param name="Value">numero entre 0 y 7</param>
    Private Sub MultiplicadorA2(ByVal Value As Long)

        If Value < 0 Then Value = Value * -1
        Value = Value Mod 8
        If Value = 0 Then Value = 1
        Me.mMulti2 = CInt(Value)

    End Sub

    ''' <summary>
    ''' Obtiene el tercer multiplicador
    ''' </summary>
    ''' <param name="Value">numero entre 0 y 41</param>
    Private Sub MultiplicadorA3(ByVal Value As Long)

        If Value < 0 Then Value = Value * -1
        Value = Value Mod 42
        ' Mod 42 gives 0..41, and 0 is mapped to 10, so the shift is never zero and lies in 1..41.
        If Value = 0 Then Value = 10
        Me.mMulti3 = CInt(Value)

    End Sub

    ''' <summary>
    ''' Obtiene el cuarto multiplicador
    ''' </summary>
    ''' <param name="Value">numero entre 0 y 41</param>
    Private Sub MultiplicadorA4(ByVal Value As Long)

        If Value < 0 Then Value = Value * -1
        Value = Value Mod 42
        If Value = 0 Then Value = 10
        Me.mMulti4 = CInt(Value)

    End Sub


    ''' <summary>
    ''' Prueba que esten obtenidos los multiplicadores.
    ''' </summary>
    Private Function HayMultiplicadores() As Boolean

        Dim bValor As Boolean

        Try
            ' A zero field means it has not been set, since each MultiplicadorA method maps zero
            ' to a nonzero value.
            If Me.mMulti1 = 0 OrElse Me.mMulti2 = 0 OrElse
            Me.mMulti3 = 0 OrElse Me.mMulti4 = 0 Then
                bValor = False
            Else
                bValor = True
            End If

        Catch ex As Exception
            Throw New InvalidOperationException(StringTable.GetString45() & ex.Message, ex)
        End Try
        Return bValor

    End Function


    ''' <summary>
    ''' Adds Multi to each character code, wrapping at 256, and Dividir reverses it. For example, 97
    ''' plus 12 gives 109, and 250 plus 12 gives 262 Mod 256 = 6.
    ''' </summary>
    Private Function Multiplicar(ByVal Valor As String, ByVal Multi As Integer) As String

        Dim i As Integer
        Dim sResult As New StringBuilder()

        Try

            For i = 0 To Valor.Length - 1
                sResult.Append(Chr((Asc(Valor.Substring(i, 1)) + Multi) Mod 256))
            Next i

        Catch ex As Exception
            Throw New InvalidOperationException(StringTable.GetString46() & ex.Message, ex)
        End Try

        Return sResult.ToString()

    End Function


    ''' <summary>
    ''' Subtracts Multi from each character code, and a negative result wraps back into 0..255.
    ''' </summary>
    Private Function Dividir(ByVal Valor As String, ByVal Multi As Integer) As String

        Dim i As Integer
        Dim sResult As New StringBuilder()
        Dim lTmp As Integer

        Try
            For i = 0 To Valor.Length - 1
                lTmp = Asc(Valor.Substring(i, 1)) - Multi
                If lTmp < 0 Then
                    ' The formula equals lTmp + 256. For example, 6 - 12 = -6, and 255 - ((-6 + 1)
                    ' * -1) = 255 - 5 = 250, which is the code Multiplicar turned into 6.
                    lTmp = 255 - ((lTmp + 1) * -1)
                End If
                sResult.Append(Chr(lTmp))
            Next i

        Catch ex As Exception
            Throw New InvalidOperationException(StringTable.GetString47() & ex.Message, ex)
        End Try

        Return sResult.ToString()

    End Function

    ''' <summary>
    ''' Converts each character code to Hex$ text and concatenates the results. Single-digit results
    ''' get StringTable.GetString48 prepended.
    ''' </summary>
    Private Function StrToHex(ByVal Data As String) As String

        Dim i As Long
        Dim s As String
        Dim c As String
        Dim sResult As New StringBuilder()

        For i = 1 To Len(Data)
            ' Right$ of Left$ picks the i-th character, counting from 1.
            c = Right$(Left$(Data, CInt(i)), 1)
            ' Characters equal to StringTable.GetString8 under text comparison are skipped and
            ' produce no output.
            If Not c = StringTable.GetString8() Then
                s = Hex$(Asc(c))
                If Len(s) = 1 Then s = StringTable.GetString48() & s
                sResult.Append(s)
            End If
        Next i

        Return sResult.ToString()

    End Function

    ''' <summary>
    ''' Reads the input two characters at a time, prefixes each pair with StringTable.GetString49,
    ''' parses it with Val, and appends Chr of the result.
    ''' </summary>
    Private Function HexToStr(ByVal Data As String) As String

        Dim i As Long
        Dim c As String
        Dim s As String
        Dim h As New StringBuilder()
        Dim sResult As New StringBuilder()

        For i = 1 To Len(Data)
            c = Right$(Left$(Data, CInt(i)), 1)
            h.Append(c)
            ' A trailing single character never fills h, so it is dropped.
            If h.Length = 2 Then
                s = CStr(Chr(CInt(Val(StringTable.GetString49() & h.ToString()))))
                sResult.Append(s)
                h.Clear()
            End If
        Next i

        Return sResult.ToString()

    End Function

#End Region

End Class

End Namespace
