Imports System.Runtime.InteropServices

' The table that the files reach through Imports StringTables. It lies in the root namespace (OBRIVIA), since a
' global namespace StringTable (006's table) would otherwise be found before any imported class of that name.

    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class StringTable

        ''' <summary>
        ''' The 661 bytes behind this table, restored in place by the shared constructor and
        ''' afterwards only read, by Decode. Any code in the assembly can reach the array because it
        ''' is Friend Shared, but a string already cached in DecodedStrings keeps its text.
        ''' </summary>
        Friend Shared EncodedData As Byte()
        ''' <summary>
        ''' Fifty cache slots, 0 to 49. A slot is written only by Decode, the first time its getter
        ''' runs, and is then returned as the same string instance on every later call.
        ''' </summary>
        Friend Shared DecodedStrings As String()

        ''' <summary>
        ''' Reads length bytes from offset as UTF-8, caches the text at slot index and returns it.
        ''' Its three arguments come straight from literals in each getter, so the byte layout and
        ''' those literals must change together. Otherwise a getter returns the wrong text or
        ''' GetString throws ArgumentOutOfRangeException.
        ''' </summary>
        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            DecodedStrings(index) = text
            Return text
        End Function

        ''' <summary>
        ''' The first call decodes bytes 0 to 17. The If skips Decode on later calls, because slot 0
        ''' is no longer Nothing.
        ''' </summary>
        Public Shared Function GetString00() As String
            Return If(DecodedStrings(0), Decode(0, 0, 18))
        End Function

        ''' <summary>
        ''' Offsets chain: GetString00 took 18 bytes from 0, so this span starts at 18, and its 7
        ''' bytes end at 24, placing GetString02 at 25.
        ''' </summary>
        Public Shared Function GetString01() As String
            Return If(DecodedStrings(1), Decode(1, 18, 7))
        End Function

        ''' <summary>
        ''' 33 bytes, 25 to 57. The short spans that follow (1, 2, 1, 2 bytes at 58, 59, 61 and 62)
        ''' bring the offset to 64.
        ''' </summary>
        Public Shared Function GetString02() As String
            Return If(DecodedStrings(2), Decode(2, 25, 33))
        End Function

        Public Shared Function GetString03() As String
            Return If(DecodedStrings(3), Decode(3, 58, 1))
        End Function

        Public Shared Function GetString04() As String
            Return If(DecodedStrings(4), Decode(4, 59, 2))
        End Function

        Public Shared Function GetString05() As String
            Return If(DecodedStrings(5), Decode(5, 61, 1))
        End Function

        Public Shared Function GetString06() As String
            Return If(DecodedStrings(6), Decode(6, 62, 2))
        End Function

        ''' <summary>
        ''' The largest span in the early part of the table, 180 bytes from 64 to 243. Adding 180 to
        ''' 64 gives 244, the offset of GetString08.
        ''' </summary>
        Public Shared Function GetString07() As String
            Return If(DecodedStrings(7), Decode(7, 64, 180))
        End Function

        Public Shared Function GetString08() As String
            Return If(DecodedStrings(8), Decode(8, 244, 6))
        End Function

        Public Shared Function GetString09() As String
            Return If(DecodedStrings(9), Decode(9, 250, 2))
        End Function

        Public Shared Function GetString10() As String
            Return If(DecodedStrings(10), Decode(10, 252, 11))
        End Function

        ''' <summary>
        ''' 59 bytes from 263 end at 321, so GetString12 starts at 322.
        ''' </summary>
        Public Shared Function GetString11() As String
            Return If(DecodedStrings(11), Decode(11, 263, 59))
        End Function

        Public Shared Function GetString12() As String
            Return If(DecodedStrings(12), Decode(12, 322, 19))
        End Function

        Public Shared Function GetString13() As String
            Return If(DecodedStrings(13), Decode(13, 341, 17))
        End Function

        Public Shared Function GetString14() As String
            Return If(DecodedStrings(14), Decode(14, 358, 13))
        End Function

        Public Shared Function GetString15() As String
            Return If(DecodedStrings(15), Decode(15, 371, 24))
        End Function

        Public Shared Function GetString16() As String
            Return If(DecodedStrings(16), Decode(16, 395, 11))
        End Function

        Public Shared Function GetString17() As String
            Return If(DecodedStrings(17), Decode(17, 406, 9))
        End Function

        ''' <summary>
        ''' Five bytes, 415 to 419. GetString20 begins at 420 directly after, so no bytes are set
        ''' aside for slot 19, and no member here fills that slot.
        ''' </summary>
        Public Shared Function GetString18() As String
            Return If(DecodedStrings(18), Decode(18, 415, 5))
        End Function

        Public Shared Function GetString20() As String
            Return If(DecodedStrings(20), Decode(20, 420, 17))
        End Function

        Public Shared Function GetString21() As String
            Return If(DecodedStrings(21), Decode(21, 437, 2))
        End Function

        Public Shared Function GetString22() As String
            Return If(DecodedStrings(22), Decode(22, 439, 1))
        End Function

        ''' <summary>
        ''' Length 0 returns a zero-length string that is still cached, since it is not Nothing.
        ''' Because it takes no bytes, GetString24 reuses offset 440 for its single byte.
        ''' </summary>
        Public Shared Function GetString23() As String
            Return If(DecodedStrings(23), Decode(23, 440, 0))
        End Function

        Public Shared Function GetString24() As String
            Return If(DecodedStrings(24), Decode(24, 440, 1))
        End Function

        Public Shared Function GetString25() As String
            Return If(DecodedStrings(25), Decode(25, 441, 1))
        End Function

        Public Shared Function GetString26() As String
            Return If(DecodedStrings(26), Decode(26, 442, 13))
        End Function

        Public Shared Function GetString27() As String
            Return If(DecodedStrings(27), Decode(27, 455, 1))
        End Function

        ''' <summary>
        ''' 86 bytes from 456 to 541, the second-longest span after GetString07. GetString29 then
        ''' takes 5 bytes from 542.
        ''' </summary>
        Public Shared Function GetString28() As String
            Return If(DecodedStrings(28), Decode(28, 456, 86))
        End Function

        Public Shared Function GetString29() As String
            Return If(DecodedStrings(29), Decode(29, 542, 5))
        End Function

        ''' <summary>
        ''' Starts at 547, where GetString29's 5 bytes from 542 end. Slot 30 has no bytes and no
        ''' getter here, and stays Nothing.
        ''' </summary>
        Public Shared Function GetString31() As String
            Return If(DecodedStrings(31), Decode(31, 547, 1))
        End Function

        Public Shared Function GetString32() As String
            Return If(DecodedStrings(32), Decode(32, 548, 1))
        End Function

        Public Shared Function GetString33() As String
            Return If(DecodedStrings(33), Decode(33, 549, 5))
        End Function

        Public Shared Function GetString34() As String
            Return If(DecodedStrings(34), Decode(34, 554, 1))
        End Function

        ''' <summary>
        ''' From GetString31 on, one-byte spans alternate with 4- to 6-byte spans. For example, 555
        ''' plus 4 gives 559 for GetString36, and 559 plus 1 gives 560 for GetString37.
        ''' </summary>
        Public Shared Function GetString35() As String
            Return If(DecodedStrings(35), Decode(35, 555, 4))
        End Function

        Public Shared Function GetString36() As String
            Return If(DecodedStrings(36), Decode(36, 559, 1))
        End Function

        Public Shared Function GetString37() As String
            Return If(DecodedStrings(37), Decode(37, 560, 4))
        End Function

        Public Shared Function GetString38() As String
            Return If(DecodedStrings(38), Decode(38, 564, 1))
        End Function

        Public Shared Function GetString39() As String
            Return If(DecodedStrings(39), Decode(39, 565, 6))
        End Function

        Public Shared Function GetString40() As String
            Return If(DecodedStrings(40), Decode(40, 571, 1))
        End Function

        Public Shared Function GetString41() As String
            Return If(DecodedStrings(41), Decode(41, 572, 5))
        End Function

        Public Shared Function GetString42() As String
            Return If(DecodedStrings(42), Decode(42, 577, 1))
        End Function

        ''' <summary>
        ''' 578 plus 6 gives 584, the single byte of GetString44. Then 585 starts GetString45's 6
        ''' bytes.
        ''' </summary>
        Public Shared Function GetString43() As String
            Return If(DecodedStrings(43), Decode(43, 578, 6))
        End Function

        Public Shared Function GetString44() As String
            Return If(DecodedStrings(44), Decode(44, 584, 1))
        End Function

        Public Shared Function GetString45() As String
            Return If(DecodedStrings(45), Decode(45, 585, 6))
        End Function

        Public Shared Function GetString46() As String
            Return If(DecodedStrings(46), Decode(46, 591, 1))
        End Function

        Public Shared Function GetString47() As String
            Return If(DecodedStrings(47), Decode(47, 592, 6))
        End Function

        ''' <summary>
        ''' A single byte at 598, the last of the alternating short spans.
        ''' </summary>
        Public Shared Function GetString48() As String
            Return If(DecodedStrings(48), Decode(48, 598, 1))
        End Function

        ''' <summary>
        ''' The last span, 62 bytes from 599, ends at byte 661, the length of EncodedData. A new
        ''' entry would go after 661 and need a larger DecodedStrings as well.
        ''' </summary>
        Public Shared Function GetString49() As String
            Return If(DecodedStrings(49), Decode(49, 599, 62))
        End Function

        ''' <summary>
        ''' Runs once, before any Shared member is first touched. So by the time a getter can call
        ''' Decode, both arrays exist and every byte is restored.
        ''' </summary>
        Shared Sub New()
            ' New String(49) makes 50 slots, indices 0 to 49. GetString49 writes the last one.
            DecodedStrings = New String(49) {}
            EncodedData = New Byte() {230, 196, 203, 200, 194, 198, 214, 200, 198, 230, 216, 194, 195, 215, 208, 204, 213, 213, 247, 251, 236, 246, 234, 244, _
                243, 231, 216, 212, 150, 195, 209, 205, 254, 171, 235, 230, 251, 227, 232, 173, 236, 236, 244, 161, 228, 226, 164, 241, _
                232, 250, 246, 234, 242, 254, 232, 248, 246, 189, 235, 202, 181, 234, 183, 200, 185, 174, 164, 172, 173, 187, 204, 185, _
                144, 130, 142, 146, 138, 134, 144, 140, 149, 149, 177, 157, 210, 223, 189, 143, 151, 146, 220, 209, 186, 150, 154, 146, _
                191, 170, 175, 172, 135, 171, 224, 237, 141, 177, 169, 166, 175, 169, 232, 229, 142, 169, 185, 183, 173, 179, 189, 169, _
                187, 188, 190, 241, 144, 133, 155, 152, 10, 127, 90, 72, 64, 92, 64, 76, 86, 74, 79, 79, 85, 7, 115, 109, _
                127, 105, 125, 25, 114, 94, 82, 90, 71, 82, 87, 84, 127, 83, 20, 8, 42, 44, 115, 57, 115, 40, 44, 76, _
                76, 71, 32, 41, 82, 117, 101, 107, 105, 119, 121, 109, 119, 112, 114, 61, 91, 64, 48, 95, 67, 91, 88, 53, _
                37, 57, 72, 61, 28, 14, 2, 30, 14, 2, 20, 8, 9, 9, 68, 88, 90, 92, 95, 80, 94, 48, 46, 57, _
                55, 33, 80, 51, 47, 87, 32, 7, 43, 37, 59, 37, 47, 59, 37, 34, 44, 10, 36, 97, 10, 14, 9, 12, _
                14, 123, 109, 105, 17, 45, 53, 58, 59, 61, 53, 63, 2, 37, 53, 59, 217, 199, 201, 221, 199, 192, 194, 249, _
                202, 198, 128, 196, 203, 215, 208, 220, 154, 207, 202, 216, 208, 204, 208, 220, 198, 218, 223, 223, 197, 151, 219, 211, _
                170, 255, 224, 236, 174, 227, 237, 227, 229, 246, 225, 230, 227, 167, 231, 234, 239, 247, 252, 185, 240, 240, 232, 189, _
                240, 246, 176, 247, 255, 251, 248, 240, 142, 197, 169, 153, 158, 131, 133, 142, 131, 151, 137, 142, 136, 180, 129, 151, _
                140, 146, 155, 156, 141, 171, 142, 156, 156, 128, 156, 144, 130, 158, 155, 155, 185, 148, 155, 168, 184, 170, 140, 153, _
                176, 162, 174, 178, 170, 166, 176, 172, 181, 181, 171, 141, 172, 190, 178, 174, 190, 178, 164, 184, 185, 185, 167, 138, _
                107, 79, 76, 101, 79, 65, 75, 88, 67, 68, 69, 97, 106, 70, 74, 66, 79, 90, 95, 92, 119, 91, 124, 114, _
                64, 90, 87, 88, 88, 126, 80, 80, 100, 38, 93, 90, 90, 125, 109, 99, 113, 111, 97, 117, 111, 104, 106, 68, _
                121, 111, 113, 111, 123, 97, 51, 66, 78, 60, 68, 99, 119, 121, 103, 121, 11, 31, 1, 6, 0, 28, 51, 50, _
                49, 38, 44, 36, 37, 51, 68, 42, 8, 18, 31, 16, 16, 83, 92, 41, 0, 18, 30, 2, 26, 22, 0, 28, _
                37, 37, 104, 15, 28, 0, 1, 109, 22, 49, 33, 47, 53, 43, 37, 49, 51, 52, 54, 42, 126, 8, 20, 24, _
                0, 22, 112, 29, 55, 57, 51, 32, 203, 204, 205, 224, 202, 143, 145, 141, 133, 216, 144, 220, 129, 135, 229, 235, _
                254, 155, 249, 203, 219, 222, 156, 128, 146, 148, 203, 128, 203, 144, 207, 249, 197, 200, 181, 175, 243, 169, 237, 224, _
                242, 184, 166, 167, 234, 243, 191, 185, 188, 252, 236, 162, 160, 185, 237, 232, 253, 231, 171, 179, 176, 180, 167, 172, _
                209, 204, 206, 135, 140, 156, 156, 214, 194, 197, 195, 208, 212, 212, 223, 158, 220, 216, 201, 203, 203, 196, 129, 169, _
                154, 150, 208, 133, 132, 150, 154, 134, 166, 170, 188, 160, 161, 161, 236, 160, 163, 177, 171, 164, 180, 180, 228, 170, _
                188, 251, 172, 177, 187, 255, 168, 184, 191, 163, 188, 176, 162, 178, 244, 182, 69, 94, 68, 77, 14, 65, 67, 89, _
                2, 65, 69, 1, 84, 66, 84, 73, 91, 88, 93, 93, 16}
            ' Each byte's key is its position XOR 170, so equal stored bytes at different
            ' positions restore to different values. Inserting or removing a byte shifts every
            ' later byte onto another key, and all later offsets too.
            For index As Integer = 0 To EncodedData.Length - 1
                ' Past index 255 the key can exceed a byte. At index 600, 600 Xor 170 is 754, and
                ' without And &HFF, CByte would throw OverflowException. The mask keeps 754's low
                ' 8 bits, 242, as the effective key there.
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
