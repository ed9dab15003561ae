Imports System.Runtime.InteropServices

Namespace Resources
    ''' <summary>
    ''' The attribute only sets how the runtime lays out and marshals an instance. Every member
    ''' below is Shared, so it has no bearing on any of the lookups.
    ''' </summary>
    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class StringTable

        ''' <summary>
        ''' The table's bytes. The shared constructor fills them and restores each one in place
        ''' before any getter can run. Decode then reads UTF-8 spans from the array by offset and
        ''' length. The first getter to touch a slot fixes its text, so writing to this array
        ''' afterwards does not change strings that are already cached.
        ''' </summary>
        Friend Shared EncodedData As Byte()
        ''' <summary>
        ''' A cache with one slot per string index, sized 50 (slots 0 to 49) by the shared
        ''' constructor. A slot stays Nothing until its getter first decodes it, and nothing in the
        ''' class clears it again.
        ''' </summary>
        Friend Shared DecodedStrings As String()

        ''' <summary>
        ''' Turns the length bytes starting at offset into text, stores it in slot index and returns
        ''' it. The caller's If then finds the slot filled on every later call. Offset plus length
        ''' must lie within EncodedData or GetString throws ArgumentOutOfRangeException. Index must
        ''' be below 50 or the store throws IndexOutOfRangeException.
        ''' </summary>
        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            DecodedStrings(index) = text
            Return text
        End Function

        ''' <summary>
        ''' If evaluates Decode only when slot 0 is Nothing. So bytes 0 to 14 are decoded on the
        ''' first call, and each later call returns the same cached string.
        ''' </summary>
        Public Shared Function GetString0() As String
            Return If(DecodedStrings(0), Decode(0, 0, 15))
        End Function

        ''' <summary>
        ''' Spans are packed end to end. GetString0 covers 15 bytes from 0, so this one starts at
        ''' 15, and its 11 bytes run to 25. That puts GetString2 at 26.
        ''' </summary>
        Public Shared Function GetString1() As String
            Return If(DecodedStrings(1), Decode(1, 15, 11))
        End Function

        Public Shared Function GetString2() As String
            Return If(DecodedStrings(2), Decode(2, 26, 16))
        End Function

        Public Shared Function GetString3() As String
            Return If(DecodedStrings(3), Decode(3, 42, 8))
        End Function

        Public Shared Function GetString4() As String
            Return If(DecodedStrings(4), Decode(4, 50, 16))
        End Function

        ''' <summary>
        ''' The 42 bytes from 66 run to 107 and end just before 108, where both GetString8 and
        ''' GetString11 begin.
        ''' </summary>
        Public Shared Function GetString5() As String
            Return If(DecodedStrings(5), Decode(5, 66, 42))
        End Function

        ''' <summary>
        ''' A length of 0 makes GetString return a zero-length string. It is not Nothing, so it is
        ''' still cached and Decode runs for slot 8 only once. No member of this class fills slots
        ''' 6, 7, 9, 10 or 12, so they stay Nothing.
        ''' </summary>
        Public Shared Function GetString8() As String
            Return If(DecodedStrings(8), Decode(8, 108, 0))
        End Function

        ''' <summary>
        ''' Starts at 108, the same point as GetString8, because that span takes no bytes. The 42
        ''' bytes run to 149, so GetString13 opens at 150.
        ''' </summary>
        Public Shared Function GetString11() As String
            Return If(DecodedStrings(11), Decode(11, 108, 42))
        End Function

        Public Shared Function GetString13() As String
            Return If(DecodedStrings(13), Decode(13, 150, 32))
        End Function

        Public Shared Function GetString14() As String
            Return If(DecodedStrings(14), Decode(14, 182, 15))
        End Function

        ''' <summary>
        ''' From here one-byte spans alternate with spans of 4 to 6 bytes. For example, 197 is
        ''' GetString15, 198 is GetString16, and GetString17 then takes 32 bytes, 199 to 230.
        ''' </summary>
        Public Shared Function GetString15() As String
            Return If(DecodedStrings(15), Decode(15, 197, 1))
        End Function

        Public Shared Function GetString16() As String
            Return If(DecodedStrings(16), Decode(16, 198, 1))
        End Function

        Public Shared Function GetString17() As String
            Return If(DecodedStrings(17), Decode(17, 199, 32))
        End Function

        Public Shared Function GetString18() As String
            Return If(DecodedStrings(18), Decode(18, 231, 4))
        End Function

        Public Shared Function GetString19() As String
            Return If(DecodedStrings(19), Decode(19, 235, 1))
        End Function

        Public Shared Function GetString20() As String
            Return If(DecodedStrings(20), Decode(20, 236, 4))
        End Function

        Public Shared Function GetString21() As String
            Return If(DecodedStrings(21), Decode(21, 240, 1))
        End Function

        Public Shared Function GetString22() As String
            Return If(DecodedStrings(22), Decode(22, 241, 6))
        End Function

        Public Shared Function GetString23() As String
            Return If(DecodedStrings(23), Decode(23, 247, 1))
        End Function

        ''' <summary>
        ''' Offsets keep the same chain: 248 plus 5 gives 253 for GetString25, and 253 plus 1 gives
        ''' 254 for GetString26.
        ''' </summary>
        Public Shared Function GetString24() As String
            Return If(DecodedStrings(24), Decode(24, 248, 5))
        End Function

        Public Shared Function GetString25() As String
            Return If(DecodedStrings(25), Decode(25, 253, 1))
        End Function

        Public Shared Function GetString26() As String
            Return If(DecodedStrings(26), Decode(26, 254, 5))
        End Function

        Public Shared Function GetString27() As String
            Return If(DecodedStrings(27), Decode(27, 259, 1))
        End Function

        Public Shared Function GetString28() As String
            Return If(DecodedStrings(28), Decode(28, 260, 5))
        End Function

        Public Shared Function GetString29() As String
            Return If(DecodedStrings(29), Decode(29, 265, 1))
        End Function

        Public Shared Function GetString30() As String
            Return If(DecodedStrings(30), Decode(30, 266, 5))
        End Function

        Public Shared Function GetString31() As String
            Return If(DecodedStrings(31), Decode(31, 271, 1))
        End Function

        Public Shared Function GetString32() As String
            Return If(DecodedStrings(32), Decode(32, 272, 5))
        End Function

        Public Shared Function GetString33() As String
            Return If(DecodedStrings(33), Decode(33, 277, 1))
        End Function

        Public Shared Function GetString34() As String
            Return If(DecodedStrings(34), Decode(34, 278, 5))
        End Function

        Public Shared Function GetString35() As String
            Return If(DecodedStrings(35), Decode(35, 283, 1))
        End Function

        Public Shared Function GetString36() As String
            Return If(DecodedStrings(36), Decode(36, 284, 5))
        End Function

        Public Shared Function GetString37() As String
            Return If(DecodedStrings(37), Decode(37, 289, 1))
        End Function

        ''' <summary>
        ''' GetString38 and GetString39 both read 23 bytes, 290 to 312 and 313 to 335.
        ''' </summary>
        Public Shared Function GetString38() As String
            Return If(DecodedStrings(38), Decode(38, 290, 23))
        End Function

        Public Shared Function GetString39() As String
            Return If(DecodedStrings(39), Decode(39, 313, 23))
        End Function

        Public Shared Function GetString40() As String
            Return If(DecodedStrings(40), Decode(40, 336, 36))
        End Function

        Public Shared Function GetString41() As String
            Return If(DecodedStrings(41), Decode(41, 372, 36))
        End Function

        Public Shared Function GetString42() As String
            Return If(DecodedStrings(42), Decode(42, 408, 37))
        End Function

        Public Shared Function GetString43() As String
            Return If(DecodedStrings(43), Decode(43, 445, 31))
        End Function

        Public Shared Function GetString44() As String
            Return If(DecodedStrings(44), Decode(44, 476, 33))
        End Function

        ''' <summary>
        ''' The 42 bytes from 509 end at 550, and GetString46 follows at 551.
        ''' </summary>
        Public Shared Function GetString45() As String
            Return If(DecodedStrings(45), Decode(45, 509, 42))
        End Function

        Public Shared Function GetString46() As String
            Return If(DecodedStrings(46), Decode(46, 551, 21))
        End Function

        Public Shared Function GetString47() As String
            Return If(DecodedStrings(47), Decode(47, 572, 23))
        End Function

        Public Shared Function GetString48() As String
            Return If(DecodedStrings(48), Decode(48, 595, 1))
        End Function

        ''' <summary>
        ''' The last span, 2 bytes from 596, ends at byte 598, the full length of EncodedData. A new
        ''' string would have to be appended there with its offset starting at 598.
        ''' </summary>
        Public Shared Function GetString49() As String
            Return If(DecodedStrings(49), Decode(49, 596, 2))
        End Function

        ''' <summary>
        ''' Runs once, before the first access to any Shared member. So DecodedStrings exists and
        ''' EncodedData is already restored by the time a getter reaches Decode.
        ''' </summary>
        Shared Sub New()
            ' New String(49) gives 50 slots, indices 0 to 49, matching the highest getter index of
            ' 49.
            DecodedStrings = New String(49) {}
            EncodedData = New Byte() {253, 194, 198, 154, 156, 240, 252, 223, 205, 192, 197, 210, 213, 200, 214, 245, 200, 212, 219, 220, 205, 204, 211, 207, _
                251, 215, 242, 247, 243, 245, 242, 247, 204, 205, 184, 185, 190, 189, 188, 187, 195, 180, 235, 178, 223, 164, 189, 245, _
                214, 234, 202, 174, 234, 190, 205, 234, 160, 176, 202, 233, 175, 179, 216, 248, 222, 205, 188, 129, 139, 207, 137, 131, _
                129, 145, 153, 145, 146, 142, 139, 139, 218, 154, 148, 158, 145, 141, 149, 137, 154, 158, 208, 152, 133, 215, 154, 154, _
                190, 235, 187, 188, 190, 191, 163, 191, 182, 166, 164, 239, 146, 175, 161, 229, 190, 190, 187, 171, 167, 175, 168, 180, _
                189, 189, 240, 176, 186, 176, 187, 167, 67, 95, 64, 68, 14, 70, 95, 13, 76, 76, 84, 1, 85, 82, 84, 85, _
                85, 73, 76, 92, 90, 17, 104, 85, 87, 19, 68, 84, 78, 67, 20, 86, 101, 126, 100, 109, 46, 97, 99, 121, _
                34, 97, 101, 33, 99, 105, 103, 119, 99, 107, 108, 124, 122, 49, 71, 67, 83, 62, 74, 112, 59, 109, 36, 56, _
                83, 64, 71, 84, 51, 79, 71, 57, 10, 6, 64, 21, 3, 31, 16, 69, 25, 20, 13, 21, 26, 95, 18, 18, _
                6, 83, 18, 20, 86, 19, 17, 22, 56, 50, 56, 61, 43, 43, 98, 107, 46, 55, 123, 125, 96, 32, 48, 126, _
                100, 125, 41, 44, 49, 43, 103, 127, 116, 112, 99, 104, 109, 112, 114, 118, 147, 153, 147, 245, 136, 140, 152, 154, _
                153, 140, 134, 130, 149, 144, 159, 128, 156, 152, 142, 136, 133, 130, 154, 158, 139, 133, 139, 209, 144, 148, 130, 134, _
                177, 180, 196, 224, 224, 175, 233, 227, 225, 241, 249, 241, 242, 238, 235, 235, 186, 253, 249, 240, 242, 250, 248, 167, _
                178, 223, 249, 255, 182, 243, 241, 246, 152, 146, 152, 157, 135, 128, 130, 205, 132, 130, 137, 141, 131, 131, 222, 197, _
                182, 146, 150, 217, 155, 145, 159, 143, 139, 131, 132, 152, 153, 153, 216, 213, 172, 162, 186, 186, 186, 239, 191, 185, _
                167, 179, 236, 225, 160, 166, 173, 169, 191, 191, 226, 249, 146, 182, 178, 253, 182, 182, 179, 163, 175, 167, 160, 188, _
                69, 69, 4, 9, 72, 70, 94, 94, 86, 3, 83, 85, 67, 87, 8, 5, 92, 90, 81, 85, 91, 91, 6, 29, _
                126, 90, 94, 17, 82, 82, 87, 71, 115, 123, 124, 96, 97, 97, 32, 45, 113, 102, 99, 110, 104, 99, 36, 118, _
                110, 126, 104, 53, 62, 121, 125, 116, 126, 118, 116, 43, 54, 67, 124, 112, 74, 39, 1, 7, 78, 4, 9, 20, _
                66, 0, 15, 20, 10, 3, 68, 11, 21, 15, 88, 27, 27, 95, 14, 24, 19, 23, 74, 81, 34, 31, 17, 85, _
                6, 34, 38, 105, 37, 42, 53, 109, 33, 44, 53, 45, 34, 103, 42, 42, 46, 123, 58, 60, 126, 47, 61, 57, _
                54, 54, 52, 107, 118, 3, 60, 48, 138, 231, 193, 199, 142, 194, 217, 193, 214, 202, 208, 205, 207, 194, 214, 214, _
                154, 216, 215, 204, 210, 219, 156, 211, 221, 199, 144, 211, 211, 151, 215, 221, 239, 232, 227, 236, 234, 181, 172, 193, _
                235, 237, 160, 242, 238, 238, 226, 241, 186, 238, 232, 185, 248, 254, 245, 241, 247, 247, 170, 177, 218, 254, 250, 181, _
                153, 131, 129, 143, 154, 207, 136, 130, 149, 141, 192, 135, 135, 142, 136, 128, 158, 193, 216, 201, 216, 183}
            ' Each byte is XORed with its own position and with 170. XOR undoes itself, so the
            ' stored table must hold each plain byte already XORed with the same two values.
            ' Moving any byte to another position changes what it restores to.
            For index As Integer = 0 To EncodedData.Length - 1
                ' A Byte Xor Integer gives an Integer, and past index 255 the key has high bits
                ' set. At index 300, 300 Xor 170 is 390, so the result can exceed 255 and CByte
                ' would throw OverflowException. And &HFF keeps only the low 8 bits.
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
End Namespace
