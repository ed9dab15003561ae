Imports System.Runtime.InteropServices

' The table that 003's files call as StringTable. It lies in the root namespace (OBRIVIA), since 006's global
' namespace StringTable would otherwise be found first, before any imported class of that name.

    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class StringTable

        ''' <summary>
        ''' The 1274 bytes behind 111 strings. The shared constructor restores them in place before
        ''' any getter can run, and afterwards they are only read, through Decode. A change here
        ''' after a slot is cached does not reach that slot.
        ''' </summary>
        Friend Shared EncodedData As Byte()
        ''' <summary>
        ''' One cache slot per getter, indices 0 to 110. Each slot is written once, by Decode, the
        ''' first time its getter runs. Every later call returns that same instance.
        ''' </summary>
        Friend Shared DecodedStrings As String()

        ''' <summary>
        ''' Decodes length bytes from offset as UTF-8, stores the text at slot index and returns it.
        ''' The getters pass literal numbers, so the byte layout and those numbers must change
        ''' together. A mismatch makes a getter return the wrong text, or makes GetString throw
        ''' ArgumentOutOfRangeException when offset plus length passes 1274.
        ''' </summary>
        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            DecodedStrings(index) = text
            Return text
        End Function

        ''' <summary>
        ''' Offset 0 and length 0 read no bytes, so slot 0 receives a zero-length string. That
        ''' string is not Nothing, so If returns it from then on without calling Decode again.
        ''' </summary>
        Public Shared Function GetStringEntry0() As String
            Return If(DecodedStrings(0), Decode(0, 0, 0))
        End Function

        ''' <summary>
        ''' Also starts at 0, since GetStringEntry0 takes no bytes. Its 12 bytes are 0 to 11, and
        ''' GetStringEntry2 begins at 12.
        ''' </summary>
        Public Shared Function GetStringEntry1() As String
            Return If(DecodedStrings(1), Decode(1, 0, 12))
        End Function

        Public Shared Function GetStringEntry2() As String
            Return If(DecodedStrings(2), Decode(2, 12, 11))
        End Function

        ''' <summary>
        ''' Each offset equals the previous offset plus its length. 12 plus 11 gives 23 here, and 23
        ''' plus 6 gives 29 for GetStringEntry4.
        ''' </summary>
        Public Shared Function GetStringEntry3() As String
            Return If(DecodedStrings(3), Decode(3, 23, 6))
        End Function

        Public Shared Function GetStringEntry4() As String
            Return If(DecodedStrings(4), Decode(4, 29, 1))
        End Function

        ''' <summary>
        ''' Single-byte spans at 29 and 35 sit on either side of this 5-byte span, 30 to 34.
        ''' </summary>
        Public Shared Function GetStringEntry5() As String
            Return If(DecodedStrings(5), Decode(5, 30, 5))
        End Function

        Public Shared Function GetStringEntry6() As String
            Return If(DecodedStrings(6), Decode(6, 35, 1))
        End Function

        Public Shared Function GetStringEntry7() As String
            Return If(DecodedStrings(7), Decode(7, 36, 3))
        End Function

        ''' <summary>
        ''' GetStringEntry7 ends at 36 plus 3, which gives 39 here. Then 39 plus 11 gives 50 for
        ''' GetStringEntry9.
        ''' </summary>
        Public Shared Function GetStringEntry8() As String
            Return If(DecodedStrings(8), Decode(8, 39, 11))
        End Function

        Public Shared Function GetStringEntry9() As String
            Return If(DecodedStrings(9), Decode(9, 50, 5))
        End Function

        Public Shared Function GetStringEntry10() As String
            Return If(DecodedStrings(10), Decode(10, 55, 1))
        End Function

        ''' <summary>
        ''' Nine bytes from 56 to 64, followed by GetStringEntry12's 5 bytes at 65.
        ''' </summary>
        Public Shared Function GetStringEntry11() As String
            Return If(DecodedStrings(11), Decode(11, 56, 9))
        End Function

        Public Shared Function GetStringEntry12() As String
            Return If(DecodedStrings(12), Decode(12, 65, 5))
        End Function

        ''' <summary>
        ''' 24 bytes from 70 to 93, the longest span among the first fifty entries.
        ''' </summary>
        Public Shared Function GetStringEntry13() As String
            Return If(DecodedStrings(13), Decode(13, 70, 24))
        End Function

        Public Shared Function GetStringEntry14() As String
            Return If(DecodedStrings(14), Decode(14, 94, 3))
        End Function

        Public Shared Function GetStringEntry15() As String
            Return If(DecodedStrings(15), Decode(15, 97, 1))
        End Function

        ''' <summary>
        ''' After the single byte at 97, this 3-byte span at 98 brings the offset to 101 for
        ''' GetStringEntry17.
        ''' </summary>
        Public Shared Function GetStringEntry16() As String
            Return If(DecodedStrings(16), Decode(16, 98, 3))
        End Function

        Public Shared Function GetStringEntry17() As String
            Return If(DecodedStrings(17), Decode(17, 101, 6))
        End Function

        Public Shared Function GetStringEntry18() As String
            Return If(DecodedStrings(18), Decode(18, 107, 5))
        End Function

        Public Shared Function GetStringEntry19() As String
            Return If(DecodedStrings(19), Decode(19, 112, 3))
        End Function

        Public Shared Function GetStringEntry20() As String
            Return If(DecodedStrings(20), Decode(20, 115, 6))
        End Function

        ''' <summary>
        ''' One byte at 121, between GetStringEntry20's 6 bytes from 115 and GetStringEntry22's 4
        ''' bytes from 122.
        ''' </summary>
        Public Shared Function GetStringEntry21() As String
            Return If(DecodedStrings(21), Decode(21, 121, 1))
        End Function

        Public Shared Function GetStringEntry22() As String
            Return If(DecodedStrings(22), Decode(22, 122, 4))
        End Function

        Public Shared Function GetStringEntry23() As String
            Return If(DecodedStrings(23), Decode(23, 126, 5))
        End Function

        Public Shared Function GetStringEntry24() As String
            Return If(DecodedStrings(24), Decode(24, 131, 9))
        End Function

        ''' <summary>
        ''' 13 bytes from 140 end at 152, so GetStringEntry26 starts at 153.
        ''' </summary>
        Public Shared Function GetStringEntry25() As String
            Return If(DecodedStrings(25), Decode(25, 140, 13))
        End Function

        Public Shared Function GetStringEntry26() As String
            Return If(DecodedStrings(26), Decode(26, 153, 9))
        End Function

        Public Shared Function GetStringEntry27() As String
            Return If(DecodedStrings(27), Decode(27, 162, 3))
        End Function

        Public Shared Function GetStringEntry28() As String
            Return If(DecodedStrings(28), Decode(28, 165, 7))
        End Function

        Public Shared Function GetStringEntry29() As String
            Return If(DecodedStrings(29), Decode(29, 172, 3))
        End Function

        Public Shared Function GetStringEntry30() As String
            Return If(DecodedStrings(30), Decode(30, 175, 7))
        End Function

        ''' <summary>
        ''' 5 bytes at 182 to 186. GetStringEntry32 and GetStringEntry33 then take 7 bytes each,
        ''' from 187 and 194.
        ''' </summary>
        Public Shared Function GetStringEntry31() As String
            Return If(DecodedStrings(31), Decode(31, 182, 5))
        End Function

        Public Shared Function GetStringEntry32() As String
            Return If(DecodedStrings(32), Decode(32, 187, 7))
        End Function

        Public Shared Function GetStringEntry33() As String
            Return If(DecodedStrings(33), Decode(33, 194, 7))
        End Function

        Public Shared Function GetStringEntry34() As String
            Return If(DecodedStrings(34), Decode(34, 201, 6))
        End Function

        Public Shared Function GetStringEntry35() As String
            Return If(DecodedStrings(35), Decode(35, 207, 8))
        End Function

        Public Shared Function GetStringEntry36() As String
            Return If(DecodedStrings(36), Decode(36, 215, 8))
        End Function

        ''' <summary>
        ''' From here a run of 2-, 4- and 1-byte spans (223, 225, 229, 231, 233) leads to 234.
        ''' </summary>
        Public Shared Function GetStringEntry37() As String
            Return If(DecodedStrings(37), Decode(37, 223, 2))
        End Function

        Public Shared Function GetStringEntry38() As String
            Return If(DecodedStrings(38), Decode(38, 225, 4))
        End Function

        Public Shared Function GetStringEntry39() As String
            Return If(DecodedStrings(39), Decode(39, 229, 2))
        End Function

        Public Shared Function GetStringEntry40() As String
            Return If(DecodedStrings(40), Decode(40, 231, 2))
        End Function

        Public Shared Function GetStringEntry41() As String
            Return If(DecodedStrings(41), Decode(41, 233, 1))
        End Function

        ''' <summary>
        ''' 17 bytes from 234 to 250, followed by 12 from 251 to 262 for GetStringEntry43.
        ''' </summary>
        Public Shared Function GetStringEntry42() As String
            Return If(DecodedStrings(42), Decode(42, 234, 17))
        End Function

        Public Shared Function GetStringEntry43() As String
            Return If(DecodedStrings(43), Decode(43, 251, 12))
        End Function

        Public Shared Function GetStringEntry44() As String
            Return If(DecodedStrings(44), Decode(44, 263, 3))
        End Function

        Public Shared Function GetStringEntry45() As String
            Return If(DecodedStrings(45), Decode(45, 266, 12))
        End Function

        Public Shared Function GetStringEntry46() As String
            Return If(DecodedStrings(46), Decode(46, 278, 6))
        End Function

        Public Shared Function GetStringEntry47() As String
            Return If(DecodedStrings(47), Decode(47, 284, 2))
        End Function

        Public Shared Function GetStringEntry48() As String
            Return If(DecodedStrings(48), Decode(48, 286, 4))
        End Function

        Public Shared Function GetStringEntry49() As String
            Return If(DecodedStrings(49), Decode(49, 290, 2))
        End Function

        ''' <summary>
        ''' 36 bytes, 292 to 327. Together with GetStringEntry51's 40 bytes from 328 to 367, these
        ''' are the first spans longer than 24.
        ''' </summary>
        Public Shared Function GetStringEntry50() As String
            Return If(DecodedStrings(50), Decode(50, 292, 36))
        End Function

        Public Shared Function GetStringEntry51() As String
            Return If(DecodedStrings(51), Decode(51, 328, 40))
        End Function

        Public Shared Function GetStringEntry52() As String
            Return If(DecodedStrings(52), Decode(52, 368, 9))
        End Function

        Public Shared Function GetStringEntry53() As String
            Return If(DecodedStrings(53), Decode(53, 377, 6))
        End Function

        ''' <summary>
        ''' 15 bytes from 383 end at 397, and GetStringEntry55 opens at 398.
        ''' </summary>
        Public Shared Function GetStringEntry54() As String
            Return If(DecodedStrings(54), Decode(54, 383, 15))
        End Function

        Public Shared Function GetStringEntry55() As String
            Return If(DecodedStrings(55), Decode(55, 398, 6))
        End Function

        Public Shared Function GetStringEntry56() As String
            Return If(DecodedStrings(56), Decode(56, 404, 9))
        End Function

        Public Shared Function GetStringEntry57() As String
            Return If(DecodedStrings(57), Decode(57, 413, 9))
        End Function

        ''' <summary>
        ''' A single byte at 422, between the 9 bytes of GetStringEntry57 at 413 and the 4 bytes of
        ''' GetStringEntry59 at 423.
        ''' </summary>
        Public Shared Function GetStringEntry58() As String
            Return If(DecodedStrings(58), Decode(58, 422, 1))
        End Function

        Public Shared Function GetStringEntry59() As String
            Return If(DecodedStrings(59), Decode(59, 423, 4))
        End Function

        Public Shared Function GetStringEntry60() As String
            Return If(DecodedStrings(60), Decode(60, 427, 7))
        End Function

        Public Shared Function GetStringEntry61() As String
            Return If(DecodedStrings(61), Decode(61, 434, 3))
        End Function

        ''' <summary>
        ''' 23 bytes from 437 to 459. GetStringEntry63 then starts at 460.
        ''' </summary>
        Public Shared Function GetStringEntry62() As String
            Return If(DecodedStrings(62), Decode(62, 437, 23))
        End Function

        Public Shared Function GetStringEntry63() As String
            Return If(DecodedStrings(63), Decode(63, 460, 7))
        End Function

        Public Shared Function GetStringEntry64() As String
            Return If(DecodedStrings(64), Decode(64, 467, 8))
        End Function

        Public Shared Function GetStringEntry65() As String
            Return If(DecodedStrings(65), Decode(65, 475, 1))
        End Function

        ''' <summary>
        ''' 44 bytes from 476 to 519, then 19 from 520 to 538 for GetStringEntry67.
        ''' </summary>
        Public Shared Function GetStringEntry66() As String
            Return If(DecodedStrings(66), Decode(66, 476, 44))
        End Function

        Public Shared Function GetStringEntry67() As String
            Return If(DecodedStrings(67), Decode(67, 520, 19))
        End Function

        Public Shared Function GetStringEntry68() As String
            Return If(DecodedStrings(68), Decode(68, 539, 6))
        End Function

        Public Shared Function GetStringEntry69() As String
            Return If(DecodedStrings(69), Decode(69, 545, 10))
        End Function

        Public Shared Function GetStringEntry70() As String
            Return If(DecodedStrings(70), Decode(70, 555, 8))
        End Function

        ''' <summary>
        ''' GetStringEntry71 and GetStringEntry72 each read 20 bytes, 563 to 582 and 583 to 602.
        ''' </summary>
        Public Shared Function GetStringEntry71() As String
            Return If(DecodedStrings(71), Decode(71, 563, 20))
        End Function

        Public Shared Function GetStringEntry72() As String
            Return If(DecodedStrings(72), Decode(72, 583, 20))
        End Function

        Public Shared Function GetStringEntry73() As String
            Return If(DecodedStrings(73), Decode(73, 603, 10))
        End Function

        Public Shared Function GetStringEntry74() As String
            Return If(DecodedStrings(74), Decode(74, 613, 9))
        End Function

        Public Shared Function GetStringEntry75() As String
            Return If(DecodedStrings(75), Decode(75, 622, 12))
        End Function

        ''' <summary>
        ''' A single byte at 634. It comes after GetStringEntry75's 12 bytes from 622 and before 15
        ''' bytes from 635.
        ''' </summary>
        Public Shared Function GetStringEntry76() As String
            Return If(DecodedStrings(76), Decode(76, 634, 1))
        End Function

        Public Shared Function GetStringEntry77() As String
            Return If(DecodedStrings(77), Decode(77, 635, 15))
        End Function

        Public Shared Function GetStringEntry78() As String
            Return If(DecodedStrings(78), Decode(78, 650, 7))
        End Function

        Public Shared Function GetStringEntry79() As String
            Return If(DecodedStrings(79), Decode(79, 657, 9))
        End Function

        Public Shared Function GetStringEntry80() As String
            Return If(DecodedStrings(80), Decode(80, 666, 12))
        End Function

        Public Shared Function GetStringEntry81() As String
            Return If(DecodedStrings(81), Decode(81, 678, 15))
        End Function

        Public Shared Function GetStringEntry82() As String
            Return If(DecodedStrings(82), Decode(82, 693, 2))
        End Function

        Public Shared Function GetStringEntry83() As String
            Return If(DecodedStrings(83), Decode(83, 695, 3))
        End Function

        ''' <summary>
        ''' The longest spans start here. There are 48 bytes from 698, 51 from 746 and 28 from 797.
        ''' Then, after 6 bytes at 825, GetStringEntry88 reads 52 bytes from 831 to 882, the longest
        ''' span in the table.
        ''' </summary>
        Public Shared Function GetStringEntry84() As String
            Return If(DecodedStrings(84), Decode(84, 698, 48))
        End Function

        Public Shared Function GetStringEntry85() As String
            Return If(DecodedStrings(85), Decode(85, 746, 51))
        End Function

        Public Shared Function GetStringEntry86() As String
            Return If(DecodedStrings(86), Decode(86, 797, 28))
        End Function

        Public Shared Function GetStringEntry87() As String
            Return If(DecodedStrings(87), Decode(87, 825, 6))
        End Function

        Public Shared Function GetStringEntry88() As String
            Return If(DecodedStrings(88), Decode(88, 831, 52))
        End Function

        Public Shared Function GetStringEntry89() As String
            Return If(DecodedStrings(89), Decode(89, 883, 14))
        End Function

        ''' <summary>
        ''' Lengths alternate 25, 48, 25, 48 over GetStringEntry90 to GetStringEntry93, running from
        ''' 897 to 1042.
        ''' </summary>
        Public Shared Function GetStringEntry90() As String
            Return If(DecodedStrings(90), Decode(90, 897, 25))
        End Function

        Public Shared Function GetStringEntry91() As String
            Return If(DecodedStrings(91), Decode(91, 922, 48))
        End Function

        Public Shared Function GetStringEntry92() As String
            Return If(DecodedStrings(92), Decode(92, 970, 25))
        End Function

        Public Shared Function GetStringEntry93() As String
            Return If(DecodedStrings(93), Decode(93, 995, 48))
        End Function

        ''' <summary>
        ''' Two single-byte spans sit at 1043 and 1044, just after the 48 bytes that end at 1042.
        ''' </summary>
        Public Shared Function GetStringEntry94() As String
            Return If(DecodedStrings(94), Decode(94, 1043, 1))
        End Function

        Public Shared Function GetStringEntry95() As String
            Return If(DecodedStrings(95), Decode(95, 1044, 1))
        End Function

        Public Shared Function GetStringEntry96() As String
            Return If(DecodedStrings(96), Decode(96, 1045, 10))
        End Function

        Public Shared Function GetStringEntry97() As String
            Return If(DecodedStrings(97), Decode(97, 1055, 21))
        End Function

        Public Shared Function GetStringEntry98() As String
            Return If(DecodedStrings(98), Decode(98, 1076, 12))
        End Function

        ''' <summary>
        ''' 37 bytes from 1088 end at 1124, so GetStringEntry100 starts at 1125.
        ''' </summary>
        Public Shared Function GetStringEntry99() As String
            Return If(DecodedStrings(99), Decode(99, 1088, 37))
        End Function

        Public Shared Function GetStringEntry100() As String
            Return If(DecodedStrings(100), Decode(100, 1125, 14))
        End Function

        Public Shared Function GetStringEntry101() As String
            Return If(DecodedStrings(101), Decode(101, 1139, 4))
        End Function

        Public Shared Function GetStringEntry102() As String
            Return If(DecodedStrings(102), Decode(102, 1143, 16))
        End Function

        Public Shared Function GetStringEntry103() As String
            Return If(DecodedStrings(103), Decode(103, 1159, 3))
        End Function

        ''' <summary>
        ''' 16 bytes from 1162 to 1177. The 4-byte span of GetStringEntry105 follows at 1178.
        ''' </summary>
        Public Shared Function GetStringEntry104() As String
            Return If(DecodedStrings(104), Decode(104, 1162, 16))
        End Function

        Public Shared Function GetStringEntry105() As String
            Return If(DecodedStrings(105), Decode(105, 1178, 4))
        End Function

        Public Shared Function GetStringEntry106() As String
            Return If(DecodedStrings(106), Decode(106, 1182, 10))
        End Function

        Public Shared Function GetStringEntry107() As String
            Return If(DecodedStrings(107), Decode(107, 1192, 7))
        End Function

        Public Shared Function GetStringEntry108() As String
            Return If(DecodedStrings(108), Decode(108, 1199, 12))
        End Function

        ''' <summary>
        ''' 26 bytes from 1211 end at 1236.
        ''' </summary>
        Public Shared Function GetStringEntry109() As String
            Return If(DecodedStrings(109), Decode(109, 1211, 26))
        End Function

        ''' <summary>
        ''' The last span, 37 bytes from 1237, ends at byte 1274, the full length of EncodedData.
        ''' Adding a string means appending its bytes at 1274 and raising the cache bound below.
        ''' </summary>
        Public Shared Function GetStringEntry110() As String
            Return If(DecodedStrings(110), Decode(110, 1237, 37))
        End Function

        ''' <summary>
        ''' Runs once, before the first use of any Shared member. So both arrays exist and the bytes
        ''' are restored before any getter can reach Decode.
        ''' </summary>
        Shared Sub New()
            ' New String(110) gives 111 slots, indices 0 to 110, one for each getter from
            ' GetStringEntry0 to GetStringEntry110. A getter using index 111 would throw
            ' IndexOutOfRangeException in Decode unless this bound is raised.
            DecodedStrings = New String(110) {}
            EncodedData = New Byte() {249, 206, 201, 219, 205, 199, 252, 204, 208, 198, 206, 213, 245, 194, 197, 215, 217, 211, 236, 216, 220, 211, 217, 206, _
                215, 210, 194, 210, 222, 203, 148, 244, 196, 207, 168, 169, 174, 178, 172, 173, 206, 198, 198, 213, 166, 205, 203, 204, _
                212, 187, 184, 214, 208, 191, 180, 180, 243, 249, 241, 233, 245, 248, 249, 247, 133, 136, 135, 132, 140, 128, 204, 161, _
                167, 165, 180, 193, 172, 168, 173, 171, 218, 211, 131, 201, 131, 214, 220, 134, 195, 142, 208, 190, 184, 215, 143, 196, _
                183, 229, 179, 251, 179, 239, 241, 237, 185, 240, 189, 225, 135, 137, 128, 229, 161, 235, 165, 249, 227, 255, 167, 239, _
                175, 243, 183, 164, 191, 179, 166, 180, 68, 76, 77, 77, 79, 91, 73, 95, 67, 77, 71, 68, 66, 70, 80, 64, _
                78, 82, 85, 92, 76, 94, 82, 90, 87, 71, 89, 92, 83, 69, 85, 91, 109, 110, 105, 101, 98, 99, 101, 126, _
                118, 98, 108, 109, 103, 105, 125, 105, 115, 104, 108, 120, 112, 102, 127, 117, 119, 112, 123, 49, 40, 42, 52, 110, _
                88, 22, 72, 85, 83, 79, 23, 95, 31, 67, 36, 32, 50, 34, 76, 76, 90, 69, 69, 89, 5, 77, 1, 84, _
                82, 79, 77, 81, 13, 69, 9, 85, 98, 48, 54, 9, 62, 49, 49, 109, 106, 106, 96, 7, 15, 9, 0, 26, _
                19, 21, 7, 10, 27, 11, 116, 38, 44, 19, 32, 47, 43, 123, 116, 7, 239, 251, 228, 232, 237, 234, 132, 129, _
                130, 132, 135, 141, 134, 128, 136, 130, 147, 146, 152, 135, 158, 143, 156, 149, 201, 131, 205, 152, 154, 151, 207, 203, _
                202, 251, 246, 244, 174, 197, 223, 194, 204, 220, 207, 215, 195, 213, 200, 196, 202, 200, 176, 218, 209, 209, 223, 220, _
                198, 187, 183, 202, 180, 176, 184, 181, 184, 174, 184, 165, 175, 172, 169, 197, 206, 195, 199, 154, 212, 154, 195, 201, _
                218, 220, 218, 213, 220, 216, 213, 209, 210, 212, 210, 172, 209, 222, 216, 213, 128, 152, 135, 135, 145, 142, 158, 159, _
                131, 154, 232, 186, 245, 186, 237, 236, 250, 146, 150, 249, 246, 164, 238, 160, 251, 243, 237, 241, 173, 229, 169, 134, _
                79, 74, 90, 74, 70, 108, 67, 65, 78, 66, 84, 72, 73, 73, 87, 81, 72, 82, 86, 94, 30, 124, 115, 113, _
                126, 114, 100, 116, 22, 23, 120, 124, 65, 78, 40, 114, 60, 114, 41, 105, 99, 119, 101, 40, 38, 58, 36, 126, _
                40, 102, 56, 36, 62, 63, 89, 69, 91, 64, 68, 66, 54, 63, 71, 80, 38, 46, 43, 61, 78, 94, 76, 43, _
                48, 44, 45, 65, 29, 87, 25, 69, 1, 74, 5, 89, 41, 55, 57, 47, 55, 83, 88, 88, 34, 31, 17, 85, _
                57, 46, 41, 59, 45, 39, 108, 34, 36, 99, 47, 35, 44, 34, 39, 49, 122, 32, 104, 36, 126, 60, 51, 40, _
                62, 55, 112, 63, 57, 35, 116, 55, 207, 139, 202, 220, 199, 195, 216, 131, 227, 211, 208, 205, 207, 196, 197, 209, _
                211, 212, 214, 234, 219, 205, 202, 212, 209, 214, 195, 228, 197, 210, 198, 252, 238, 196, 234, 227, 235, 236, 248, 195, _
                227, 238, 229, 210, 227, 230, 246, 230, 242, 210, 252, 202, 251, 254, 238, 254, 250, 208, 226, 248, 226, 242, 230, 252, _
                139, 152, 183, 165, 129, 142, 136, 174, 144, 138, 148, 132, 148, 142, 133, 150, 214, 171, 138, 150, 142, 154, 142, 137, _
                155, 150, 131, 161, 132, 152, 132, 144, 184, 191, 161, 172, 189, 140, 190, 164, 182, 166, 178, 168, 167, 180, 151, 160, _
                187, 169, 187, 177, 151, 187, 252, 224, 242, 244, 247, 148, 184, 182, 182, 185, 79, 105, 81, 109, 75, 73, 77, 88, _
                78, 87, 100, 68, 85, 68, 86, 76, 74, 114, 91, 86, 80, 124, 80, 92, 65, 64, 99, 84, 87, 69, 87, 93, _
                73, 103, 105, 124, 125, 106, 112, 46, 68, 106, 110, 101, 85, 115, 118, 108, 116, 124, 59, 103, 99, 99, 57, 56, _
                108, 110, 68, 121, 115, 55, 103, 116, 28, 14, 12, 73, 29, 10, 13, 31, 1, 11, 64, 9, 7, 20, 68, 11, _
                21, 91, 8, 11, 17, 15, 25, 15, 6, 26, 21, 2, 86, 3, 27, 85, 57, 46, 41, 59, 45, 39, 108, 36, _
                44, 109, 20, 41, 35, 103, 55, 36, 44, 62, 60, 121, 45, 58, 61, 47, 49, 59, 53, 34, 118, 56, 50, 117, _
                223, 216, 205, 219, 142, 212, 156, 208, 130, 192, 207, 212, 202, 195, 132, 203, 213, 207, 152, 219, 219, 159, 208, 210, _
                211, 215, 213, 213, 152, 228, 209, 212, 248, 232, 224, 202, 252, 230, 248, 232, 240, 234, 225, 242, 217, 203, 235, 228, _
                254, 200, 253, 237, 234, 246, 242, 250, 225, 210, 243, 229, 255, 225, 241, 193, 130, 142, 200, 154, 139, 142, 158, 142, _
                138, 195, 147, 132, 146, 147, 141, 139, 157, 136, 216, 150, 152, 223, 137, 142, 151, 129, 208, 138, 198, 138, 212, 150, _
                165, 190, 164, 173, 238, 161, 163, 185, 226, 161, 165, 225, 170, 168, 165, 161, 191, 191, 246, 150, 172, 187, 185, 175, _
                183, 183, 159, 179, 188, 178, 183, 161, 89, 120, 77, 72, 92, 76, 68, 110, 80, 74, 84, 68, 84, 78, 69, 86, _
                101, 104, 89, 79, 91, 112, 78, 89, 87, 65, 100, 89, 83, 23, 71, 80, 107, 121, 107, 97, 46, 96, 126, 105, _
                103, 113, 32, 110, 96, 39, 113, 118, 127, 105, 56, 98, 46, 98, 60, 126, 125, 102, 124, 117, 54, 121, 123, 97, _
                74, 9, 13, 73, 29, 14, 26, 8, 6, 77, 51, 4, 7, 21, 7, 13, 57, 9, 17, 13, 27, 13, 21, 28, _
                1, 44, 35, 16, 0, 18, 55, 29, 47, 40, 35, 29, 38, 42, 108, 62, 39, 34, 50, 34, 46, 103, 39, 45, _
                63, 56, 51, 121, 49, 57, 124, 40, 33, 54, 34, 113, 45, 103, 41, 117, 201, 196, 221, 197, 202, 143, 194, 194, _
                214, 131, 194, 196, 134, 212, 197, 211, 223, 223, 150, 202, 221, 240, 222, 215, 215, 208, 196, 225, 215, 195, 220, 149, _
                198, 206, 206, 221, 174, 197, 195, 196, 204, 163, 251, 177, 251, 167, 203, 203, 186, 224, 169, 228, 206, 237, 243, 237, _
                247, 225, 228, 232, 216, 246, 249, 240, 202, 167, 173, 175, 186, 207, 166, 162, 171, 173, 192, 201, 157, 215, 153, 204, _
                218, 128, 201, 132, 222, 176, 178, 221, 137, 194, 141, 223, 141, 197, 137, 213, 247, 235, 179, 250, 179, 239, 141, 131, _
                134, 227, 187, 241, 187, 231, 249, 229, 161, 234, 165, 249, 145, 141, 252, 253, 169, 227, 173, 170, 231, 170, 244, 153, _
                99, 96, 109, 9, 85, 29, 81, 86, 92, 99, 0, 90, 22, 90, 95, 20, 71, 27, 116, 112, 117, 122, 28, 70, _
                0, 78, 115, 121, 119, 101, 20, 78, 58, 118, 40, 52, 46, 116, 61, 112, 121, 51, 125, 33, 125, 54, 121, 86, _
                127, 122, 106, 122, 118, 92, 112, 124, 103, 96, 117, 66, 115, 118, 102, 118, 2, 40, 26, 0, 26, 10, 30, 4, _
                3, 16, 63, 50, 7, 17, 1, 38, 22, 26, 13, 10, 27, 43, 20, 24, 82, 0, 21, 16, 4, 20, 28, 85, _
                41, 39, 41, 60, 61, 42, 108, 46, 45, 54, 44, 37, 102, 41, 43, 49, 122, 57, 61, 121, 45, 62, 42, 56, _
                54, 125}
            ' Each byte's key is its position XOR 170, so the key varies with position. At index
            ' 85 the key is 255 and flips every bit. At index 170 it is 0 and leaves the byte as
            ' stored. Because of this, inserting or removing a byte shifts every later byte onto a
            ' different key.
            For index As Integer = 0 To EncodedData.Length - 1
                ' Byte Xor Integer yields an Integer, and from index 256 on the result can exceed
                ' 255. At index 1000, 1000 Xor 170 is 834, so without And &HFF, CByte would throw
                ' OverflowException. The mask keeps the low 8 bits, so 66 of the key is what
                ' applies there.
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
