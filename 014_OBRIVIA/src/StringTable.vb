Imports System.Runtime.InteropServices

' The table that 014's files call as StringTable. It lies in the root namespace (OBRIVIA), since 006's global
' namespace StringTable would otherwise be found first, before the class that Imports Resources would bring.

    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class StringTable

        ''' <summary>
        ''' The bytes of every string the getters return, laid end to end with no separator. The
        ''' literal in the shared constructor fills it, and the constructor rewrites each byte in
        ''' place before any getter can run, so Decode always reads the rewritten bytes, never the
        ''' literal's values. Each getter names a fixed offset and length into it. The spans follow
        ''' one another in getter order and cover bytes 0 through 5515, so changing one length
        ''' shifts the offset of every later getter.
        ''' </summary>
        Friend Shared EncodedData As Byte()
        ''' <summary>
        ''' One cache slot per string id, created with slots 0 to 321 so the highest getter,
        ''' GetString321, fits. A slot stays Nothing until its getter first runs, and Decode then
        ''' stores the text there. Ids 217 to 243 and 245 to 248 have no getter, so this class never
        ''' fills those slots. The field is writable, so putting Nothing back into a slot only makes
        ''' the next call decode the same bytes again.
        ''' </summary>
        Friend Shared DecodedStrings As String()

        ''' <summary>
        ''' Turns one span of EncodedData into text and caches it under its id. Only the getters
        ''' call it, and only while their slot is Nothing. The length counts bytes, not characters:
        ''' a character that UTF-8 stores in two or more bytes makes the string shorter than length.
        ''' The span must lie inside the array. Encoding.GetString throws
        ''' ArgumentOutOfRangeException for a negative offset or length, or for offset plus length
        ''' past the end, and then nothing is cached.
        ''' </summary>
        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            ' Encoding.UTF8 replaces invalid byte sequences with U+FFFD rather than throwing. A
            ' span that starts or ends inside a multi-byte character still gives a string, with
            ' the broken character replaced.
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            ' The store comes before the return, so the getter's If finds the slot filled on every
            ' later call and hands back this same instance without decoding again. If two threads
            ' call a getter for the first time together, both may decode; each writes an equal
            ' string built from the same bytes, and the later write stays.
            DecodedStrings(index) = text
            ' Returning the local rather than reading the slot again gives the caller the string
            ' this call decoded, whatever another thread has written to the slot in the meantime.
            Return text
        End Function

        ''' <summary>
        ''' Every GetStringN here follows one pattern. The two-argument If returns slot N when it is
        ''' not Nothing and only otherwise evaluates Decode, so each span is converted at most once
        ''' while its slot stays filled. The id passed to Decode must equal the slot that If reads;
        ''' otherwise the result would be cached under another id and this getter would decode on
        ''' every call. GetString0 covers bytes 0 to 25, the first 26 of the table.
        ''' </summary>
        Public Shared Function GetString0() As String
            ' On the first call slot 0 is Nothing, so Decode(0, 0, 26) runs and fills it. On later
            ' calls If returns the stored string and does not evaluate its second argument.
            Return If(DecodedStrings(0), Decode(0, 0, 26))
        End Function

        ''' <summary>
        ''' Bytes 26 to 44. The offset 26 is where GetString0's span ends (0 plus 26), which keeps
        ''' the two spans from overlapping.
        ''' </summary>
        Public Shared Function GetString1() As String
            Return If(DecodedStrings(1), Decode(1, 26, 19))
        End Function

        ''' <summary>
        ''' Bytes 45 to 104, the 60 bytes after GetString1's span (26 plus 19 gives 45).
        ''' </summary>
        Public Shared Function GetString2() As String
            Return If(DecodedStrings(2), Decode(2, 45, 60))
        End Function

        ''' <summary>
        ''' Bytes 105 to 139, starting at 45 plus 60.
        ''' </summary>
        Public Shared Function GetString3() As String
            Return If(DecodedStrings(3), Decode(3, 105, 35))
        End Function

        ''' <summary>
        ''' Bytes 140 to 156, the 17 bytes after GetString3's span ends at 139.
        ''' </summary>
        Public Shared Function GetString4() As String
            Return If(DecodedStrings(4), Decode(4, 140, 17))
        End Function

        ''' <summary>
        ''' Bytes 157 to 168, since 140 plus 17 is 157.
        ''' </summary>
        Public Shared Function GetString5() As String
            Return If(DecodedStrings(5), Decode(5, 157, 12))
        End Function

        ''' <summary>
        ''' Bytes 169 to 181.
        ''' </summary>
        Public Shared Function GetString6() As String
            Return If(DecodedStrings(6), Decode(6, 169, 13))
        End Function

        ''' <summary>
        ''' Bytes 182 to 192, the 11 bytes after GetString6's 13 (169 plus 13 gives 182).
        ''' </summary>
        Public Shared Function GetString7() As String
            Return If(DecodedStrings(7), Decode(7, 182, 11))
        End Function

        ''' <summary>
        ''' Bytes 193 to 196. A four-byte span gives one to four characters, depending on how many
        ''' bytes each character takes in UTF-8.
        ''' </summary>
        Public Shared Function GetString8() As String
            Return If(DecodedStrings(8), Decode(8, 193, 4))
        End Function

        ''' <summary>
        ''' Bytes 197 to 215, starting at 193 plus 4.
        ''' </summary>
        Public Shared Function GetString9() As String
            Return If(DecodedStrings(9), Decode(9, 197, 19))
        End Function

        ''' <summary>
        ''' Bytes 216 to 232.
        ''' </summary>
        Public Shared Function GetString10() As String
            Return If(DecodedStrings(10), Decode(10, 216, 17))
        End Function

        ''' <summary>
        ''' Bytes 233 to 251. The span ends four bytes before position 256, where the constructor's
        ''' Xor value starts its cycle over.
        ''' </summary>
        Public Shared Function GetString11() As String
            Return If(DecodedStrings(11), Decode(11, 233, 19))
        End Function

        ''' <summary>
        ''' Bytes 252 to 290. The span straddles position 256: bytes 252 to 255 were rewritten with
        ''' the last Xor values of the first 256-byte cycle, and byte 256 with 170 again, as byte 0
        ''' was.
        ''' </summary>
        Public Shared Function GetString12() As String
            Return If(DecodedStrings(12), Decode(12, 252, 39))
        End Function

        ''' <summary>
        ''' Bytes 291 to 328, starting at 252 plus 39.
        ''' </summary>
        Public Shared Function GetString13() As String
            Return If(DecodedStrings(13), Decode(13, 291, 38))
        End Function

        ''' <summary>
        ''' A one-byte span at position 329. A lone byte gives one character only if it is below
        ''' 128; any other lone byte is invalid UTF-8 and comes back as U+FFFD.
        ''' </summary>
        Public Shared Function GetString14() As String
            Return If(DecodedStrings(14), Decode(14, 329, 1))
        End Function

        ''' <summary>
        ''' Bytes 330 to 337, directly after GetString14's single byte.
        ''' </summary>
        Public Shared Function GetString15() As String
            Return If(DecodedStrings(15), Decode(15, 330, 8))
        End Function

        ''' <summary>
        ''' Bytes 338 to 343.
        ''' </summary>
        Public Shared Function GetString16() As String
            Return If(DecodedStrings(16), Decode(16, 338, 6))
        End Function

        ''' <summary>
        ''' Bytes 344 to 351, starting at 338 plus 6.
        ''' </summary>
        Public Shared Function GetString17() As String
            Return If(DecodedStrings(17), Decode(17, 344, 8))
        End Function

        ''' <summary>
        ''' Bytes 352 to 360.
        ''' </summary>
        Public Shared Function GetString18() As String
            Return If(DecodedStrings(18), Decode(18, 352, 9))
        End Function

        ''' <summary>
        ''' Bytes 361 to 365, starting at 352 plus 9.
        ''' </summary>
        Public Shared Function GetString19() As String
            Return If(DecodedStrings(19), Decode(19, 361, 5))
        End Function

        ''' <summary>
        ''' Bytes 366 to 376.
        ''' </summary>
        Public Shared Function GetString20() As String
            Return If(DecodedStrings(20), Decode(20, 366, 11))
        End Function

        ''' <summary>
        ''' Bytes 377 to 389.
        ''' </summary>
        Public Shared Function GetString21() As String
            Return If(DecodedStrings(21), Decode(21, 377, 13))
        End Function

        ''' <summary>
        ''' Bytes 390 to 396, starting at 377 plus 13.
        ''' </summary>
        Public Shared Function GetString22() As String
            Return If(DecodedStrings(22), Decode(22, 390, 7))
        End Function

        ''' <summary>
        ''' Bytes 397 to 408.
        ''' </summary>
        Public Shared Function GetString23() As String
            Return If(DecodedStrings(23), Decode(23, 397, 12))
        End Function

        ''' <summary>
        ''' Bytes 409 to 419.
        ''' </summary>
        Public Shared Function GetString24() As String
            Return If(DecodedStrings(24), Decode(24, 409, 11))
        End Function

        ''' <summary>
        ''' Bytes 420 to 436, starting at 409 plus 11.
        ''' </summary>
        Public Shared Function GetString25() As String
            Return If(DecodedStrings(25), Decode(25, 420, 17))
        End Function

        ''' <summary>
        ''' Bytes 437 to 451.
        ''' </summary>
        Public Shared Function GetString26() As String
            Return If(DecodedStrings(26), Decode(26, 437, 15))
        End Function

        ''' <summary>
        ''' Bytes 452 to 459.
        ''' </summary>
        Public Shared Function GetString27() As String
            Return If(DecodedStrings(27), Decode(27, 452, 8))
        End Function

        ''' <summary>
        ''' Bytes 460 to 469, starting at 452 plus 8.
        ''' </summary>
        Public Shared Function GetString28() As String
            Return If(DecodedStrings(28), Decode(28, 460, 10))
        End Function

        ''' <summary>
        ''' Bytes 470 to 478.
        ''' </summary>
        Public Shared Function GetString29() As String
            Return If(DecodedStrings(29), Decode(29, 470, 9))
        End Function

        ''' <summary>
        ''' Bytes 479 to 490.
        ''' </summary>
        Public Shared Function GetString30() As String
            Return If(DecodedStrings(30), Decode(30, 479, 12))
        End Function

        ''' <summary>
        ''' Bytes 491 to 494, four bytes starting at 479 plus 12.
        ''' </summary>
        Public Shared Function GetString31() As String
            Return If(DecodedStrings(31), Decode(31, 491, 4))
        End Function

        ''' <summary>
        ''' Bytes 495 to 514. The span crosses position 512, so its last three bytes were rewritten
        ''' with the same Xor values as bytes 0 to 2.
        ''' </summary>
        Public Shared Function GetString32() As String
            Return If(DecodedStrings(32), Decode(32, 495, 20))
        End Function

        ''' <summary>
        ''' Bytes 515 to 528, starting at 495 plus 20.
        ''' </summary>
        Public Shared Function GetString33() As String
            Return If(DecodedStrings(33), Decode(33, 515, 14))
        End Function

        ''' <summary>
        ''' Bytes 529 to 550.
        ''' </summary>
        Public Shared Function GetString34() As String
            Return If(DecodedStrings(34), Decode(34, 529, 22))
        End Function

        ''' <summary>
        ''' Bytes 551 to 566, starting at 529 plus 22.
        ''' </summary>
        Public Shared Function GetString35() As String
            Return If(DecodedStrings(35), Decode(35, 551, 16))
        End Function

        ''' <summary>
        ''' Bytes 567 to 587.
        ''' </summary>
        Public Shared Function GetString36() As String
            Return If(DecodedStrings(36), Decode(36, 567, 21))
        End Function

        ''' <summary>
        ''' Bytes 588 to 602.
        ''' </summary>
        Public Shared Function GetString37() As String
            Return If(DecodedStrings(37), Decode(37, 588, 15))
        End Function

        ''' <summary>
        ''' Bytes 603 to 622.
        ''' </summary>
        Public Shared Function GetString38() As String
            Return If(DecodedStrings(38), Decode(38, 603, 20))
        End Function

        ''' <summary>
        ''' Bytes 623 to 636, starting at 603 plus 20.
        ''' </summary>
        Public Shared Function GetString39() As String
            Return If(DecodedStrings(39), Decode(39, 623, 14))
        End Function

        ''' <summary>
        ''' Bytes 637 to 654.
        ''' </summary>
        Public Shared Function GetString40() As String
            Return If(DecodedStrings(40), Decode(40, 637, 18))
        End Function

        ''' <summary>
        ''' Bytes 655 to 666.
        ''' </summary>
        Public Shared Function GetString41() As String
            Return If(DecodedStrings(41), Decode(41, 655, 12))
        End Function

        ''' <summary>
        ''' Bytes 667 to 692, 26 bytes starting at 655 plus 12.
        ''' </summary>
        Public Shared Function GetString42() As String
            Return If(DecodedStrings(42), Decode(42, 667, 26))
        End Function

        ''' <summary>
        ''' Bytes 693 to 712.
        ''' </summary>
        Public Shared Function GetString43() As String
            Return If(DecodedStrings(43), Decode(43, 693, 20))
        End Function

        ''' <summary>
        ''' Bytes 713 to 732, the same length as GetString43's span and right after it.
        ''' </summary>
        Public Shared Function GetString44() As String
            Return If(DecodedStrings(44), Decode(44, 713, 20))
        End Function

        ''' <summary>
        ''' Bytes 733 to 760.
        ''' </summary>
        Public Shared Function GetString45() As String
            Return If(DecodedStrings(45), Decode(45, 733, 28))
        End Function

        ''' <summary>
        ''' Bytes 761 to 774. The span crosses position 768, so the Xor value cycle starts over
        ''' inside it.
        ''' </summary>
        Public Shared Function GetString46() As String
            Return If(DecodedStrings(46), Decode(46, 761, 14))
        End Function

        ''' <summary>
        ''' Bytes 775 to 792, starting at 761 plus 14.
        ''' </summary>
        Public Shared Function GetString47() As String
            Return If(DecodedStrings(47), Decode(47, 775, 18))
        End Function

        ''' <summary>
        ''' Bytes 793 to 804.
        ''' </summary>
        Public Shared Function GetString48() As String
            Return If(DecodedStrings(48), Decode(48, 793, 12))
        End Function

        ''' <summary>
        ''' Bytes 805 to 820.
        ''' </summary>
        Public Shared Function GetString49() As String
            Return If(DecodedStrings(49), Decode(49, 805, 16))
        End Function

        ''' <summary>
        ''' Bytes 821 to 826, six bytes.
        ''' </summary>
        Public Shared Function GetString50() As String
            Return If(DecodedStrings(50), Decode(50, 821, 6))
        End Function

        ''' <summary>
        ''' Bytes 827 to 846. Its end, 847, is the offset shared by the next two getters.
        ''' </summary>
        Public Shared Function GetString51() As String
            Return If(DecodedStrings(51), Decode(51, 827, 20))
        End Function

        ''' <summary>
        ''' Length 0 at offset 847. Decode returns an empty string, which is not Nothing, so after
        ''' the first call If returns the cached value and Decode does not run again. The offset
        ''' only has to lie within the array.
        ''' </summary>
        Public Shared Function GetString52() As String
            Return If(DecodedStrings(52), Decode(52, 847, 0))
        End Function

        ''' <summary>
        ''' Offset 847 again, the same as GetString52's. The spans still do not overlap because
        ''' GetString52 takes no bytes. This covers bytes 847 to 854.
        ''' </summary>
        Public Shared Function GetString53() As String
            Return If(DecodedStrings(53), Decode(53, 847, 8))
        End Function

        ''' <summary>
        ''' Bytes 855 to 874, starting at 847 plus 8.
        ''' </summary>
        Public Shared Function GetString54() As String
            Return If(DecodedStrings(54), Decode(54, 855, 20))
        End Function

        ''' <summary>
        ''' Bytes 875 to 896.
        ''' </summary>
        Public Shared Function GetString55() As String
            Return If(DecodedStrings(55), Decode(55, 875, 22))
        End Function

        ''' <summary>
        ''' Bytes 897 to 950, 54 bytes starting at 875 plus 22.
        ''' </summary>
        Public Shared Function GetString56() As String
            Return If(DecodedStrings(56), Decode(56, 897, 54))
        End Function

        ''' <summary>
        ''' Bytes 951 to 979.
        ''' </summary>
        Public Shared Function GetString57() As String
            Return If(DecodedStrings(57), Decode(57, 951, 29))
        End Function

        ''' <summary>
        ''' Bytes 980 to 984.
        ''' </summary>
        Public Shared Function GetString58() As String
            Return If(DecodedStrings(58), Decode(58, 980, 5))
        End Function

        ''' <summary>
        ''' Bytes 985 to 1040. The span crosses position 1024, where the Xor value cycle starts
        ''' over.
        ''' </summary>
        Public Shared Function GetString59() As String
            Return If(DecodedStrings(59), Decode(59, 985, 56))
        End Function

        ''' <summary>
        ''' Bytes 1041 and 1042. A two-byte span holds either two single-byte characters or one
        ''' two-byte character.
        ''' </summary>
        Public Shared Function GetString60() As String
            Return If(DecodedStrings(60), Decode(60, 1041, 2))
        End Function

        ''' <summary>
        ''' Bytes 1043 and 1044, directly after GetString60's two.
        ''' </summary>
        Public Shared Function GetString61() As String
            Return If(DecodedStrings(61), Decode(61, 1043, 2))
        End Function

        ''' <summary>
        ''' Bytes 1045 to 1059.
        ''' </summary>
        Public Shared Function GetString62() As String
            Return If(DecodedStrings(62), Decode(62, 1045, 15))
        End Function

        ''' <summary>
        ''' Bytes 1060 to 1069.
        ''' </summary>
        Public Shared Function GetString63() As String
            Return If(DecodedStrings(63), Decode(63, 1060, 10))
        End Function

        ''' <summary>
        ''' Bytes 1070 to 1088.
        ''' </summary>
        Public Shared Function GetString64() As String
            Return If(DecodedStrings(64), Decode(64, 1070, 19))
        End Function

        ''' <summary>
        ''' Bytes 1089 to 1107, the same length as GetString64's span and right after it.
        ''' </summary>
        Public Shared Function GetString65() As String
            Return If(DecodedStrings(65), Decode(65, 1089, 19))
        End Function

        ''' <summary>
        ''' Bytes 1108 to 1122.
        ''' </summary>
        Public Shared Function GetString66() As String
            Return If(DecodedStrings(66), Decode(66, 1108, 15))
        End Function

        ''' <summary>
        ''' Bytes 1123 to 1130.
        ''' </summary>
        Public Shared Function GetString67() As String
            Return If(DecodedStrings(67), Decode(67, 1123, 8))
        End Function

        ''' <summary>
        ''' Bytes 1131 to 1145.
        ''' </summary>
        Public Shared Function GetString68() As String
            Return If(DecodedStrings(68), Decode(68, 1131, 15))
        End Function

        ''' <summary>
        ''' Bytes 1146 to 1149.
        ''' </summary>
        Public Shared Function GetString69() As String
            Return If(DecodedStrings(69), Decode(69, 1146, 4))
        End Function

        ''' <summary>
        ''' Bytes 1150 to 1165.
        ''' </summary>
        Public Shared Function GetString70() As String
            Return If(DecodedStrings(70), Decode(70, 1150, 16))
        End Function

        ''' <summary>
        ''' Bytes 1166 and 1167, another two-byte span.
        ''' </summary>
        Public Shared Function GetString71() As String
            Return If(DecodedStrings(71), Decode(71, 1166, 2))
        End Function

        ''' <summary>
        ''' Bytes 1168 to 1178.
        ''' </summary>
        Public Shared Function GetString72() As String
            Return If(DecodedStrings(72), Decode(72, 1168, 11))
        End Function

        ''' <summary>
        ''' Bytes 1179 to 1181. A three-byte span gives one to three characters.
        ''' </summary>
        Public Shared Function GetString73() As String
            Return If(DecodedStrings(73), Decode(73, 1179, 3))
        End Function

        ''' <summary>
        ''' Bytes 1182 to 1185.
        ''' </summary>
        Public Shared Function GetString74() As String
            Return If(DecodedStrings(74), Decode(74, 1182, 4))
        End Function

        ''' <summary>
        ''' Bytes 1186 to 1190.
        ''' </summary>
        Public Shared Function GetString75() As String
            Return If(DecodedStrings(75), Decode(75, 1186, 5))
        End Function

        ''' <summary>
        ''' Bytes 1191 to 1211.
        ''' </summary>
        Public Shared Function GetString76() As String
            Return If(DecodedStrings(76), Decode(76, 1191, 21))
        End Function

        ''' <summary>
        ''' Bytes 1212 to 1246.
        ''' </summary>
        Public Shared Function GetString77() As String
            Return If(DecodedStrings(77), Decode(77, 1212, 35))
        End Function

        ''' <summary>
        ''' Bytes 1247 to 1283. The span crosses position 1280, so its last four bytes share their
        ''' Xor values with bytes 0 to 3.
        ''' </summary>
        Public Shared Function GetString78() As String
            Return If(DecodedStrings(78), Decode(78, 1247, 37))
        End Function

        ''' <summary>
        ''' Bytes 1284 to 1318.
        ''' </summary>
        Public Shared Function GetString79() As String
            Return If(DecodedStrings(79), Decode(79, 1284, 35))
        End Function

        ''' <summary>
        ''' Bytes 1319 to 1362. This is the first of three consecutive 44-byte spans; each starts 44
        ''' after the one before.
        ''' </summary>
        Public Shared Function GetString80() As String
            Return If(DecodedStrings(80), Decode(80, 1319, 44))
        End Function

        ''' <summary>
        ''' Bytes 1363 to 1406.
        ''' </summary>
        Public Shared Function GetString81() As String
            Return If(DecodedStrings(81), Decode(81, 1363, 44))
        End Function

        ''' <summary>
        ''' Bytes 1407 to 1450.
        ''' </summary>
        Public Shared Function GetString82() As String
            Return If(DecodedStrings(82), Decode(82, 1407, 44))
        End Function

        ''' <summary>
        ''' Bytes 1451 to 1455.
        ''' </summary>
        Public Shared Function GetString83() As String
            Return If(DecodedStrings(83), Decode(83, 1451, 5))
        End Function

        ''' <summary>
        ''' Bytes 1456 to 1499.
        ''' </summary>
        Public Shared Function GetString84() As String
            Return If(DecodedStrings(84), Decode(84, 1456, 44))
        End Function

        ''' <summary>
        ''' Bytes 1500 to 1554. The span crosses position 1536.
        ''' </summary>
        Public Shared Function GetString85() As String
            Return If(DecodedStrings(85), Decode(85, 1500, 55))
        End Function

        ''' <summary>
        ''' Bytes 1555 to 1597.
        ''' </summary>
        Public Shared Function GetString86() As String
            Return If(DecodedStrings(86), Decode(86, 1555, 43))
        End Function

        ''' <summary>
        ''' Bytes 1598 to 1645.
        ''' </summary>
        Public Shared Function GetString87() As String
            Return If(DecodedStrings(87), Decode(87, 1598, 48))
        End Function

        ''' <summary>
        ''' Bytes 1646 to 1693.
        ''' </summary>
        Public Shared Function GetString88() As String
            Return If(DecodedStrings(88), Decode(88, 1646, 48))
        End Function

        ''' <summary>
        ''' Bytes 1694 to 1743.
        ''' </summary>
        Public Shared Function GetString89() As String
            Return If(DecodedStrings(89), Decode(89, 1694, 50))
        End Function

        ''' <summary>
        ''' Bytes 1744 to 1793. The span crosses position 1792, so its last two bytes share their
        ''' Xor values with bytes 0 and 1.
        ''' </summary>
        Public Shared Function GetString90() As String
            Return If(DecodedStrings(90), Decode(90, 1744, 50))
        End Function

        ''' <summary>
        ''' Bytes 1794 to 1842.
        ''' </summary>
        Public Shared Function GetString91() As String
            Return If(DecodedStrings(91), Decode(91, 1794, 49))
        End Function

        ''' <summary>
        ''' Bytes 1843 to 1893.
        ''' </summary>
        Public Shared Function GetString92() As String
            Return If(DecodedStrings(92), Decode(92, 1843, 51))
        End Function

        ''' <summary>
        ''' Bytes 1894 to 1967. At 74 bytes this is the longest span of any getter.
        ''' </summary>
        Public Shared Function GetString93() As String
            Return If(DecodedStrings(93), Decode(93, 1894, 74))
        End Function

        ''' <summary>
        ''' Bytes 1968 to 1979.
        ''' </summary>
        Public Shared Function GetString94() As String
            Return If(DecodedStrings(94), Decode(94, 1968, 12))
        End Function

        Public Shared Function GetString95() As String
            Return If(DecodedStrings(95), Decode(95, 1980, 11))
        End Function

        Public Shared Function GetString96() As String
            Return If(DecodedStrings(96), Decode(96, 1991, 12))
        End Function

        Public Shared Function GetString97() As String
            Return If(DecodedStrings(97), Decode(97, 2003, 12))
        End Function

        Public Shared Function GetString98() As String
            Return If(DecodedStrings(98), Decode(98, 2015, 12))
        End Function

        Public Shared Function GetString99() As String
            Return If(DecodedStrings(99), Decode(99, 2027, 17))
        End Function

        ''' <summary>
        ''' Bytes 2044 to 2053. The span crosses position 2048.
        ''' </summary>
        Public Shared Function GetString100() As String
            Return If(DecodedStrings(100), Decode(100, 2044, 10))
        End Function

        Public Shared Function GetString101() As String
            Return If(DecodedStrings(101), Decode(101, 2054, 20))
        End Function

        Public Shared Function GetString102() As String
            Return If(DecodedStrings(102), Decode(102, 2074, 27))
        End Function

        Public Shared Function GetString103() As String
            Return If(DecodedStrings(103), Decode(103, 2101, 6))
        End Function

        Public Shared Function GetString104() As String
            Return If(DecodedStrings(104), Decode(104, 2107, 19))
        End Function

        Public Shared Function GetString105() As String
            Return If(DecodedStrings(105), Decode(105, 2126, 16))
        End Function

        ''' <summary>
        ''' Bytes 2142 to 2145.
        ''' </summary>
        Public Shared Function GetString106() As String
            Return If(DecodedStrings(106), Decode(106, 2142, 4))
        End Function

        Public Shared Function GetString107() As String
            Return If(DecodedStrings(107), Decode(107, 2146, 10))
        End Function

        Public Shared Function GetString108() As String
            Return If(DecodedStrings(108), Decode(108, 2156, 17))
        End Function

        Public Shared Function GetString109() As String
            Return If(DecodedStrings(109), Decode(109, 2173, 20))
        End Function

        Public Shared Function GetString110() As String
            Return If(DecodedStrings(110), Decode(110, 2193, 7))
        End Function

        Public Shared Function GetString111() As String
            Return If(DecodedStrings(111), Decode(111, 2200, 10))
        End Function

        Public Shared Function GetString112() As String
            Return If(DecodedStrings(112), Decode(112, 2210, 9))
        End Function

        Public Shared Function GetString113() As String
            Return If(DecodedStrings(113), Decode(113, 2219, 12))
        End Function

        Public Shared Function GetString114() As String
            Return If(DecodedStrings(114), Decode(114, 2231, 9))
        End Function

        Public Shared Function GetString115() As String
            Return If(DecodedStrings(115), Decode(115, 2240, 12))
        End Function

        Public Shared Function GetString116() As String
            Return If(DecodedStrings(116), Decode(116, 2252, 9))
        End Function

        Public Shared Function GetString117() As String
            Return If(DecodedStrings(117), Decode(117, 2261, 12))
        End Function

        Public Shared Function GetString118() As String
            Return If(DecodedStrings(118), Decode(118, 2273, 8))
        End Function

        Public Shared Function GetString119() As String
            Return If(DecodedStrings(119), Decode(119, 2281, 4))
        End Function

        Public Shared Function GetString120() As String
            Return If(DecodedStrings(120), Decode(120, 2285, 4))
        End Function

        ''' <summary>
        ''' A one-byte span at position 2289. As with GetString14, only a byte below 128 gives a
        ''' character other than U+FFFD.
        ''' </summary>
        Public Shared Function GetString121() As String
            Return If(DecodedStrings(121), Decode(121, 2289, 1))
        End Function

        ''' <summary>
        ''' A one-byte span at position 2290, right after GetString121's.
        ''' </summary>
        Public Shared Function GetString122() As String
            Return If(DecodedStrings(122), Decode(122, 2290, 1))
        End Function

        Public Shared Function GetString123() As String
            Return If(DecodedStrings(123), Decode(123, 2291, 6))
        End Function

        ''' <summary>
        ''' Bytes 2297 to 2331. The span crosses position 2304.
        ''' </summary>
        Public Shared Function GetString124() As String
            Return If(DecodedStrings(124), Decode(124, 2297, 35))
        End Function

        Public Shared Function GetString125() As String
            Return If(DecodedStrings(125), Decode(125, 2332, 22))
        End Function

        Public Shared Function GetString126() As String
            Return If(DecodedStrings(126), Decode(126, 2354, 16))
        End Function

        Public Shared Function GetString127() As String
            Return If(DecodedStrings(127), Decode(127, 2370, 4))
        End Function

        Public Shared Function GetString128() As String
            Return If(DecodedStrings(128), Decode(128, 2374, 12))
        End Function

        Public Shared Function GetString129() As String
            Return If(DecodedStrings(129), Decode(129, 2386, 37))
        End Function

        Public Shared Function GetString130() As String
            Return If(DecodedStrings(130), Decode(130, 2423, 21))
        End Function

        Public Shared Function GetString131() As String
            Return If(DecodedStrings(131), Decode(131, 2444, 11))
        End Function

        Public Shared Function GetString132() As String
            Return If(DecodedStrings(132), Decode(132, 2455, 36))
        End Function

        Public Shared Function GetString133() As String
            Return If(DecodedStrings(133), Decode(133, 2491, 19))
        End Function

        Public Shared Function GetString134() As String
            Return If(DecodedStrings(134), Decode(134, 2510, 10))
        End Function

        Public Shared Function GetString135() As String
            Return If(DecodedStrings(135), Decode(135, 2520, 35))
        End Function

        ''' <summary>
        ''' Bytes 2555 to 2571. The span crosses position 2560.
        ''' </summary>
        Public Shared Function GetString136() As String
            Return If(DecodedStrings(136), Decode(136, 2555, 17))
        End Function

        Public Shared Function GetString137() As String
            Return If(DecodedStrings(137), Decode(137, 2572, 6))
        End Function

        Public Shared Function GetString138() As String
            Return If(DecodedStrings(138), Decode(138, 2578, 33))
        End Function

        Public Shared Function GetString139() As String
            Return If(DecodedStrings(139), Decode(139, 2611, 24))
        End Function

        Public Shared Function GetString140() As String
            Return If(DecodedStrings(140), Decode(140, 2635, 11))
        End Function

        Public Shared Function GetString141() As String
            Return If(DecodedStrings(141), Decode(141, 2646, 9))
        End Function

        Public Shared Function GetString142() As String
            Return If(DecodedStrings(142), Decode(142, 2655, 7))
        End Function

        Public Shared Function GetString143() As String
            Return If(DecodedStrings(143), Decode(143, 2662, 41))
        End Function

        Public Shared Function GetString144() As String
            Return If(DecodedStrings(144), Decode(144, 2703, 19))
        End Function

        Public Shared Function GetString145() As String
            Return If(DecodedStrings(145), Decode(145, 2722, 10))
        End Function

        Public Shared Function GetString146() As String
            Return If(DecodedStrings(146), Decode(146, 2732, 43))
        End Function

        Public Shared Function GetString147() As String
            Return If(DecodedStrings(147), Decode(147, 2775, 28))
        End Function

        Public Shared Function GetString148() As String
            Return If(DecodedStrings(148), Decode(148, 2803, 8))
        End Function

        ''' <summary>
        ''' Bytes 2811 to 2822. The span crosses position 2816.
        ''' </summary>
        Public Shared Function GetString149() As String
            Return If(DecodedStrings(149), Decode(149, 2811, 12))
        End Function

        Public Shared Function GetString150() As String
            Return If(DecodedStrings(150), Decode(150, 2823, 51))
        End Function

        Public Shared Function GetString151() As String
            Return If(DecodedStrings(151), Decode(151, 2874, 21))
        End Function

        Public Shared Function GetString152() As String
            Return If(DecodedStrings(152), Decode(152, 2895, 16))
        End Function

        Public Shared Function GetString153() As String
            Return If(DecodedStrings(153), Decode(153, 2911, 4))
        End Function

        Public Shared Function GetString154() As String
            Return If(DecodedStrings(154), Decode(154, 2915, 10))
        End Function

        Public Shared Function GetString155() As String
            Return If(DecodedStrings(155), Decode(155, 2925, 37))
        End Function

        Public Shared Function GetString156() As String
            Return If(DecodedStrings(156), Decode(156, 2962, 17))
        End Function

        Public Shared Function GetString157() As String
            Return If(DecodedStrings(157), Decode(157, 2979, 8))
        End Function

        Public Shared Function GetString158() As String
            Return If(DecodedStrings(158), Decode(158, 2987, 31))
        End Function

        Public Shared Function GetString159() As String
            Return If(DecodedStrings(159), Decode(159, 3018, 21))
        End Function

        ''' <summary>
        ''' Bytes 3039 to 3078. The span crosses position 3072.
        ''' </summary>
        Public Shared Function GetString160() As String
            Return If(DecodedStrings(160), Decode(160, 3039, 40))
        End Function

        Public Shared Function GetString161() As String
            Return If(DecodedStrings(161), Decode(161, 3079, 30))
        End Function

        Public Shared Function GetString162() As String
            Return If(DecodedStrings(162), Decode(162, 3109, 42))
        End Function

        Public Shared Function GetString163() As String
            Return If(DecodedStrings(163), Decode(163, 3151, 5))
        End Function

        Public Shared Function GetString164() As String
            Return If(DecodedStrings(164), Decode(164, 3156, 40))
        End Function

        ''' <summary>
        ''' Bytes 3196 and 3197.
        ''' </summary>
        Public Shared Function GetString165() As String
            Return If(DecodedStrings(165), Decode(165, 3196, 2))
        End Function

        ''' <summary>
        ''' Bytes 3198 and 3199.
        ''' </summary>
        Public Shared Function GetString166() As String
            Return If(DecodedStrings(166), Decode(166, 3198, 2))
        End Function

        Public Shared Function GetString167() As String
            Return If(DecodedStrings(167), Decode(167, 3200, 16))
        End Function

        Public Shared Function GetString168() As String
            Return If(DecodedStrings(168), Decode(168, 3216, 19))
        End Function

        Public Shared Function GetString169() As String
            Return If(DecodedStrings(169), Decode(169, 3235, 15))
        End Function

        Public Shared Function GetString170() As String
            Return If(DecodedStrings(170), Decode(170, 3250, 13))
        End Function

        Public Shared Function GetString171() As String
            Return If(DecodedStrings(171), Decode(171, 3263, 16))
        End Function

        Public Shared Function GetString172() As String
            Return If(DecodedStrings(172), Decode(172, 3279, 13))
        End Function

        Public Shared Function GetString173() As String
            Return If(DecodedStrings(173), Decode(173, 3292, 19))
        End Function

        Public Shared Function GetString174() As String
            Return If(DecodedStrings(174), Decode(174, 3311, 16))
        End Function

        ''' <summary>
        ''' Bytes 3327 to 3341. The span starts one byte before position 3328, where the Xor value
        ''' cycle starts over.
        ''' </summary>
        Public Shared Function GetString175() As String
            Return If(DecodedStrings(175), Decode(175, 3327, 15))
        End Function

        Public Shared Function GetString176() As String
            Return If(DecodedStrings(176), Decode(176, 3342, 12))
        End Function

        Public Shared Function GetString177() As String
            Return If(DecodedStrings(177), Decode(177, 3354, 37))
        End Function

        Public Shared Function GetString178() As String
            Return If(DecodedStrings(178), Decode(178, 3391, 23))
        End Function

        Public Shared Function GetString179() As String
            Return If(DecodedStrings(179), Decode(179, 3414, 8))
        End Function

        Public Shared Function GetString180() As String
            Return If(DecodedStrings(180), Decode(180, 3422, 12))
        End Function

        Public Shared Function GetString181() As String
            Return If(DecodedStrings(181), Decode(181, 3434, 7))
        End Function

        Public Shared Function GetString182() As String
            Return If(DecodedStrings(182), Decode(182, 3441, 44))
        End Function

        Public Shared Function GetString183() As String
            Return If(DecodedStrings(183), Decode(183, 3485, 16))
        End Function

        Public Shared Function GetString184() As String
            Return If(DecodedStrings(184), Decode(184, 3501, 28))
        End Function

        Public Shared Function GetString185() As String
            Return If(DecodedStrings(185), Decode(185, 3529, 15))
        End Function

        Public Shared Function GetString186() As String
            Return If(DecodedStrings(186), Decode(186, 3544, 12))
        End Function

        Public Shared Function GetString187() As String
            Return If(DecodedStrings(187), Decode(187, 3556, 13))
        End Function

        ''' <summary>
        ''' Bytes 3569 to 3600. The span crosses position 3584.
        ''' </summary>
        Public Shared Function GetString188() As String
            Return If(DecodedStrings(188), Decode(188, 3569, 32))
        End Function

        Public Shared Function GetString189() As String
            Return If(DecodedStrings(189), Decode(189, 3601, 36))
        End Function

        Public Shared Function GetString190() As String
            Return If(DecodedStrings(190), Decode(190, 3637, 16))
        End Function

        Public Shared Function GetString191() As String
            Return If(DecodedStrings(191), Decode(191, 3653, 7))
        End Function

        Public Shared Function GetString192() As String
            Return If(DecodedStrings(192), Decode(192, 3660, 11))
        End Function

        Public Shared Function GetString193() As String
            Return If(DecodedStrings(193), Decode(193, 3671, 11))
        End Function

        Public Shared Function GetString194() As String
            Return If(DecodedStrings(194), Decode(194, 3682, 8))
        End Function

        Public Shared Function GetString195() As String
            Return If(DecodedStrings(195), Decode(195, 3690, 12))
        End Function

        Public Shared Function GetString196() As String
            Return If(DecodedStrings(196), Decode(196, 3702, 8))
        End Function

        Public Shared Function GetString197() As String
            Return If(DecodedStrings(197), Decode(197, 3710, 11))
        End Function

        Public Shared Function GetString198() As String
            Return If(DecodedStrings(198), Decode(198, 3721, 6))
        End Function

        Public Shared Function GetString199() As String
            Return If(DecodedStrings(199), Decode(199, 3727, 6))
        End Function

        Public Shared Function GetString200() As String
            Return If(DecodedStrings(200), Decode(200, 3733, 21))
        End Function

        Public Shared Function GetString201() As String
            Return If(DecodedStrings(201), Decode(201, 3754, 10))
        End Function

        Public Shared Function GetString202() As String
            Return If(DecodedStrings(202), Decode(202, 3764, 11))
        End Function

        Public Shared Function GetString203() As String
            Return If(DecodedStrings(203), Decode(203, 3775, 36))
        End Function

        ''' <summary>
        ''' Bytes 3811 to 3850. The span crosses position 3840.
        ''' </summary>
        Public Shared Function GetString204() As String
            Return If(DecodedStrings(204), Decode(204, 3811, 40))
        End Function

        Public Shared Function GetString205() As String
            Return If(DecodedStrings(205), Decode(205, 3851, 32))
        End Function

        Public Shared Function GetString206() As String
            Return If(DecodedStrings(206), Decode(206, 3883, 18))
        End Function

        Public Shared Function GetString207() As String
            Return If(DecodedStrings(207), Decode(207, 3901, 14))
        End Function

        Public Shared Function GetString208() As String
            Return If(DecodedStrings(208), Decode(208, 3915, 30))
        End Function

        Public Shared Function GetString209() As String
            Return If(DecodedStrings(209), Decode(209, 3945, 40))
        End Function

        Public Shared Function GetString210() As String
            Return If(DecodedStrings(210), Decode(210, 3985, 11))
        End Function

        Public Shared Function GetString211() As String
            Return If(DecodedStrings(211), Decode(211, 3996, 12))
        End Function

        Public Shared Function GetString212() As String
            Return If(DecodedStrings(212), Decode(212, 4008, 49))
        End Function

        ''' <summary>
        ''' Bytes 4057 to 4105. The span crosses position 4096.
        ''' </summary>
        Public Shared Function GetString213() As String
            Return If(DecodedStrings(213), Decode(213, 4057, 49))
        End Function

        Public Shared Function GetString214() As String
            Return If(DecodedStrings(214), Decode(214, 4106, 58))
        End Function

        Public Shared Function GetString215() As String
            Return If(DecodedStrings(215), Decode(215, 4164, 41))
        End Function

        ''' <summary>
        ''' Bytes 4205 to 4258, the last span before the gap in ids. The next getter is
        ''' GetString244, and its offset continues at 4259, so ids 217 to 243 take no bytes of the
        ''' table.
        ''' </summary>
        Public Shared Function GetString216() As String
            Return If(DecodedStrings(216), Decode(216, 4205, 54))
        End Function

        ''' <summary>
        ''' Bytes 4259 to 4266. Slot 244 is used, but no getter exists for ids 245 to 248, and the
        ''' next span, GetString249's, begins right at 4267.
        ''' </summary>
        Public Shared Function GetString244() As String
            Return If(DecodedStrings(244), Decode(244, 4259, 8))
        End Function

        ''' <summary>
        ''' Bytes 4267 to 4269, starting at 4259 plus 8.
        ''' </summary>
        Public Shared Function GetString249() As String
            Return If(DecodedStrings(249), Decode(249, 4267, 3))
        End Function

        ''' <summary>
        ''' Bytes 4270 to 4308.
        ''' </summary>
        Public Shared Function GetString250() As String
            Return If(DecodedStrings(250), Decode(250, 4270, 39))
        End Function

        ''' <summary>
        ''' Bytes 4309 to 4358. The span crosses position 4352.
        ''' </summary>
        Public Shared Function GetString251() As String
            Return If(DecodedStrings(251), Decode(251, 4309, 50))
        End Function

        ''' <summary>
        ''' Bytes 4359 to 4381.
        ''' </summary>
        Public Shared Function GetString252() As String
            Return If(DecodedStrings(252), Decode(252, 4359, 23))
        End Function

        Public Shared Function GetString253() As String
            Return If(DecodedStrings(253), Decode(253, 4382, 5))
        End Function

        Public Shared Function GetString254() As String
            Return If(DecodedStrings(254), Decode(254, 4387, 26))
        End Function

        Public Shared Function GetString255() As String
            Return If(DecodedStrings(255), Decode(255, 4413, 8))
        End Function

        Public Shared Function GetString256() As String
            Return If(DecodedStrings(256), Decode(256, 4421, 15))
        End Function

        Public Shared Function GetString257() As String
            Return If(DecodedStrings(257), Decode(257, 4436, 12))
        End Function

        Public Shared Function GetString258() As String
            Return If(DecodedStrings(258), Decode(258, 4448, 5))
        End Function

        Public Shared Function GetString259() As String
            Return If(DecodedStrings(259), Decode(259, 4453, 9))
        End Function

        Public Shared Function GetString260() As String
            Return If(DecodedStrings(260), Decode(260, 4462, 8))
        End Function

        Public Shared Function GetString261() As String
            Return If(DecodedStrings(261), Decode(261, 4470, 6))
        End Function

        Public Shared Function GetString262() As String
            Return If(DecodedStrings(262), Decode(262, 4476, 8))
        End Function

        Public Shared Function GetString263() As String
            Return If(DecodedStrings(263), Decode(263, 4484, 10))
        End Function

        Public Shared Function GetString264() As String
            Return If(DecodedStrings(264), Decode(264, 4494, 11))
        End Function

        Public Shared Function GetString265() As String
            Return If(DecodedStrings(265), Decode(265, 4505, 6))
        End Function

        Public Shared Function GetString266() As String
            Return If(DecodedStrings(266), Decode(266, 4511, 11))
        End Function

        Public Shared Function GetString267() As String
            Return If(DecodedStrings(267), Decode(267, 4522, 8))
        End Function

        Public Shared Function GetString268() As String
            Return If(DecodedStrings(268), Decode(268, 4530, 11))
        End Function

        Public Shared Function GetString269() As String
            Return If(DecodedStrings(269), Decode(269, 4541, 14))
        End Function

        Public Shared Function GetString270() As String
            Return If(DecodedStrings(270), Decode(270, 4555, 12))
        End Function

        Public Shared Function GetString271() As String
            Return If(DecodedStrings(271), Decode(271, 4567, 10))
        End Function

        Public Shared Function GetString272() As String
            Return If(DecodedStrings(272), Decode(272, 4577, 8))
        End Function

        Public Shared Function GetString273() As String
            Return If(DecodedStrings(273), Decode(273, 4585, 16))
        End Function

        ''' <summary>
        ''' Bytes 4601 to 4612. The span crosses position 4608.
        ''' </summary>
        Public Shared Function GetString274() As String
            Return If(DecodedStrings(274), Decode(274, 4601, 12))
        End Function

        Public Shared Function GetString275() As String
            Return If(DecodedStrings(275), Decode(275, 4613, 8))
        End Function

        Public Shared Function GetString276() As String
            Return If(DecodedStrings(276), Decode(276, 4621, 3))
        End Function

        Public Shared Function GetString277() As String
            Return If(DecodedStrings(277), Decode(277, 4624, 7))
        End Function

        Public Shared Function GetString278() As String
            Return If(DecodedStrings(278), Decode(278, 4631, 17))
        End Function

        Public Shared Function GetString279() As String
            Return If(DecodedStrings(279), Decode(279, 4648, 15))
        End Function

        Public Shared Function GetString280() As String
            Return If(DecodedStrings(280), Decode(280, 4663, 16))
        End Function

        Public Shared Function GetString281() As String
            Return If(DecodedStrings(281), Decode(281, 4679, 14))
        End Function

        Public Shared Function GetString282() As String
            Return If(DecodedStrings(282), Decode(282, 4693, 16))
        End Function

        Public Shared Function GetString283() As String
            Return If(DecodedStrings(283), Decode(283, 4709, 46))
        End Function

        Public Shared Function GetString284() As String
            Return If(DecodedStrings(284), Decode(284, 4755, 9))
        End Function

        Public Shared Function GetString285() As String
            Return If(DecodedStrings(285), Decode(285, 4764, 19))
        End Function

        Public Shared Function GetString286() As String
            Return If(DecodedStrings(286), Decode(286, 4783, 9))
        End Function

        Public Shared Function GetString287() As String
            Return If(DecodedStrings(287), Decode(287, 4792, 7))
        End Function

        Public Shared Function GetString288() As String
            Return If(DecodedStrings(288), Decode(288, 4799, 17))
        End Function

        Public Shared Function GetString289() As String
            Return If(DecodedStrings(289), Decode(289, 4816, 10))
        End Function

        Public Shared Function GetString290() As String
            Return If(DecodedStrings(290), Decode(290, 4826, 38))
        End Function

        ''' <summary>
        ''' Bytes 4864 to 4883. The span starts exactly at a multiple of 256, so its first byte was
        ''' rewritten with 170, like byte 0.
        ''' </summary>
        Public Shared Function GetString291() As String
            Return If(DecodedStrings(291), Decode(291, 4864, 20))
        End Function

        Public Shared Function GetString292() As String
            Return If(DecodedStrings(292), Decode(292, 4884, 5))
        End Function

        Public Shared Function GetString293() As String
            Return If(DecodedStrings(293), Decode(293, 4889, 15))
        End Function

        Public Shared Function GetString294() As String
            Return If(DecodedStrings(294), Decode(294, 4904, 35))
        End Function

        ''' <summary>
        ''' Bytes 4939 to 5003.
        ''' </summary>
        Public Shared Function GetString295() As String
            Return If(DecodedStrings(295), Decode(295, 4939, 65))
        End Function

        Public Shared Function GetString296() As String
            Return If(DecodedStrings(296), Decode(296, 5004, 34))
        End Function

        Public Shared Function GetString297() As String
            Return If(DecodedStrings(297), Decode(297, 5038, 22))
        End Function

        Public Shared Function GetString298() As String
            Return If(DecodedStrings(298), Decode(298, 5060, 34))
        End Function

        ''' <summary>
        ''' Bytes 5094 to 5136. The span crosses position 5120.
        ''' </summary>
        Public Shared Function GetString299() As String
            Return If(DecodedStrings(299), Decode(299, 5094, 43))
        End Function

        Public Shared Function GetString300() As String
            Return If(DecodedStrings(300), Decode(300, 5137, 12))
        End Function

        Public Shared Function GetString301() As String
            Return If(DecodedStrings(301), Decode(301, 5149, 9))
        End Function

        Public Shared Function GetString302() As String
            Return If(DecodedStrings(302), Decode(302, 5158, 24))
        End Function

        Public Shared Function GetString303() As String
            Return If(DecodedStrings(303), Decode(303, 5182, 32))
        End Function

        Public Shared Function GetString304() As String
            Return If(DecodedStrings(304), Decode(304, 5214, 4))
        End Function

        Public Shared Function GetString305() As String
            Return If(DecodedStrings(305), Decode(305, 5218, 12))
        End Function

        Public Shared Function GetString306() As String
            Return If(DecodedStrings(306), Decode(306, 5230, 19))
        End Function

        Public Shared Function GetString307() As String
            Return If(DecodedStrings(307), Decode(307, 5249, 6))
        End Function

        Public Shared Function GetString308() As String
            Return If(DecodedStrings(308), Decode(308, 5255, 12))
        End Function

        Public Shared Function GetString309() As String
            Return If(DecodedStrings(309), Decode(309, 5267, 6))
        End Function

        Public Shared Function GetString310() As String
            Return If(DecodedStrings(310), Decode(310, 5273, 5))
        End Function

        Public Shared Function GetString311() As String
            Return If(DecodedStrings(311), Decode(311, 5278, 4))
        End Function

        Public Shared Function GetString312() As String
            Return If(DecodedStrings(312), Decode(312, 5282, 12))
        End Function

        Public Shared Function GetString313() As String
            Return If(DecodedStrings(313), Decode(313, 5294, 34))
        End Function

        ''' <summary>
        ''' A one-byte span at position 5328.
        ''' </summary>
        Public Shared Function GetString314() As String
            Return If(DecodedStrings(314), Decode(314, 5328, 1))
        End Function

        Public Shared Function GetString315() As String
            Return If(DecodedStrings(315), Decode(315, 5329, 44))
        End Function

        ''' <summary>
        ''' Bytes 5373 to 5380. The span crosses position 5376.
        ''' </summary>
        Public Shared Function GetString316() As String
            Return If(DecodedStrings(316), Decode(316, 5373, 8))
        End Function

        Public Shared Function GetString317() As String
            Return If(DecodedStrings(317), Decode(317, 5381, 19))
        End Function

        Public Shared Function GetString318() As String
            Return If(DecodedStrings(318), Decode(318, 5400, 30))
        End Function

        Public Shared Function GetString319() As String
            Return If(DecodedStrings(319), Decode(319, 5430, 43))
        End Function

        Public Shared Function GetString320() As String
            Return If(DecodedStrings(320), Decode(320, 5473, 36))
        End Function

        ''' <summary>
        ''' Bytes 5509 to 5515, the last span. The table must therefore hold at least 5516 bytes,
        ''' and a new string would begin at offset 5516 and use a slot above 321.
        ''' </summary>
        Public Shared Function GetString321() As String
            Return If(DecodedStrings(321), Decode(321, 5509, 7))
        End Function

        ''' <summary>
        ''' Runs once, before the first access to any shared member of StringTable, so no getter can
        ''' read EncodedData before it has been rewritten. It allocates the cache first and then
        ''' loads and rewrites the bytes; Decode needs both.
        ''' </summary>
        Shared Sub New()
            ' New String(321) gives the upper bound, not the count, so the array has 322 slots, 0
            ' to 321, all Nothing. A getter for an id above 321 would throw
            ' IndexOutOfRangeException.
            DecodedStrings = New String(321) {}
            ' The values written here are not the text bytes; the loop below rewrites each one
            ' before use. To add a string, append its UTF-8 bytes after position 5515, each put
            ' through the same rule the loop applies, so that the loop turns them back into the
            ' original bytes. Then give its getter offset 5516.
            EncodedData = New Byte() {229, 233, 250, 224, 248, 230, 237, 131, 241, 198, 195, 212, 212, 206, 208, 220, 148, 242, 232, 245, 209, 220, 215, 210, _
                199, 199, 241, 193, 198, 219, 221, 214, 235, 255, 225, 230, 224, 220, 233, 255, 244, 234, 227, 228, 245, 212, 193, 201, _
                223, 216, 204, 185, 215, 207, 221, 249, 246, 225, 245, 226, 229, 187, 180, 217, 133, 136, 131, 134, 155, 155, 191, 153, _
                131, 145, 148, 205, 198, 171, 139, 134, 145, 148, 141, 141, 187, 135, 140, 148, 128, 138, 208, 183, 164, 184, 185, 213, _
                131, 155, 132, 166, 173, 164, 163, 184, 182, 128, 175, 180, 170, 163, 228, 171, 181, 175, 248, 181, 177, 190, 184, 253, _
                166, 187, 181, 241, 159, 135, 244, 185, 69, 72, 67, 70, 91, 91, 12, 65, 75, 80, 84, 15, 111, 119, 101, 65, _
                94, 73, 93, 74, 77, 31, 1, 29, 21, 72, 0, 76, 17, 123, 91, 86, 97, 100, 125, 125, 93, 123, 109, 127, _
                118, 79, 111, 98, 109, 104, 113, 113, 95, 99, 104, 112, 108, 102, 85, 112, 98, 118, 98, 98, 121, 121, 117, 97, _
                15, 31, 26, 28, 11, 38, 1, 29, 7, 17, 19, 14, 8, 6, 16, 0, 47, 8, 29, 11, 48, 30, 17, 24, _
                59, 30, 0, 20, 4, 4, 27, 27, 43, 63, 45, 13, 33, 34, 45, 36, 44, 10, 45, 49, 35, 53, 55, 42, _
                52, 58, 44, 60, 14, 62, 47, 46, 37, 60, 34, 53, 2, 63, 49, 117, 195, 198, 216, 204, 220, 220, 195, 195, _
                195, 215, 201, 206, 200, 135, 209, 214, 223, 201, 152, 215, 223, 210, 217, 157, 219, 192, 144, 223, 217, 195, 148, 198, _
                239, 255, 166, 221, 230, 234, 172, 228, 239, 243, 229, 243, 245, 232, 234, 228, 238, 242, 247, 247, 190, 239, 253, 238, _
                225, 228, 255, 227, 242, 183, 253, 230, 202, 133, 135, 157, 206, 156, 137, 153, 204, 159, 181, 146, 131, 149, 170, 132, _
                151, 158, 170, 150, 146, 154, 181, 153, 160, 156, 156, 148, 184, 150, 153, 144, 137, 190, 164, 189, 187, 189, 169, 132, _
                166, 134, 173, 160, 175, 171, 148, 183, 181, 189, 177, 181, 187, 145, 189, 176, 183, 131, 162, 190, 176, 190, 184, 176, _
                102, 68, 73, 77, 75, 75, 124, 95, 77, 69, 73, 77, 67, 114, 87, 64, 72, 125, 77, 85, 82, 113, 93, 80, _
                87, 119, 85, 87, 87, 66, 88, 65, 92, 106, 122, 122, 77, 96, 98, 99, 103, 96, 116, 104, 105, 105, 87, 113, _
                104, 114, 118, 126, 109, 86, 111, 92, 118, 126, 121, 127, 127, 100, 96, 103, 11, 31, 7, 27, 39, 28, 32, 2, _
                1, 8, 5, 5, 47, 20, 32, 0, 9, 18, 31, 23, 27, 13, 46, 24, 20, 22, 2, 20, 24, 20, 17, 38, _
                63, 41, 26, 44, 40, 42, 62, 40, 44, 32, 37, 12, 41, 35, 33, 10, 56, 49, 61, 58, 42, 12, 57, 62, _
                39, 33, 57, 37, 47, 27, 59, 52, 206, 206, 204, 230, 204, 197, 201, 206, 214, 240, 197, 194, 211, 213, 205, 209, _
                195, 235, 202, 214, 206, 218, 206, 201, 203, 224, 213, 210, 195, 197, 221, 193, 243, 199, 231, 232, 234, 234, 232, 221, _
                240, 236, 240, 228, 244, 243, 253, 214, 255, 248, 237, 235, 247, 235, 229, 205, 224, 252, 243, 244, 229, 228, 199, 240, _
                137, 158, 154, 128, 154, 150, 160, 130, 131, 135, 133, 133, 182, 149, 139, 134, 159, 136, 139, 170, 155, 156, 137, 143, _
                155, 135, 137, 163, 147, 135, 155, 135, 190, 152, 173, 170, 187, 189, 165, 185, 187, 143, 175, 160, 162, 162, 160, 151, _
                191, 171, 183, 171, 170, 140, 185, 190, 167, 161, 185, 165, 175, 153, 187, 177, 79, 120, 77, 74, 91, 93, 69, 89, _
                91, 111, 79, 64, 66, 66, 64, 107, 85, 95, 93, 106, 91, 92, 73, 79, 91, 71, 73, 124, 87, 68, 64, 80, _
                120, 95, 105, 107, 98, 106, 127, 94, 103, 96, 117, 115, 111, 115, 125, 73, 117, 122, 124, 124, 122, 82, 125, 110, _
                102, 118, 98, 69, 119, 117, 120, 112, 25, 56, 13, 10, 27, 29, 5, 25, 27, 46, 15, 5, 19, 11, 1, 54, _
                31, 24, 13, 11, 23, 11, 5, 49, 29, 18, 20, 20, 18, 49, 29, 25, 62, 46, 58, 25, 60, 32, 60, 40, _
                48, 55, 57, 18, 35, 36, 49, 55, 51, 47, 33, 21, 49, 62, 56, 56, 54, 30, 63, 53, 35, 59, 49, 6, _
                207, 200, 221, 219, 199, 219, 213, 253, 195, 196, 197, 242, 195, 196, 209, 215, 211, 207, 193, 245, 209, 222, 216, 216, _
                214, 227, 209, 214, 211, 228, 209, 214, 255, 249, 225, 253, 247, 204, 227, 227, 236, 230, 227, 245, 239, 232, 234, 214, _
                238, 233, 241, 247, 249, 219, 222, 201, 235, 227, 245, 212, 251, 246, 253, 249, 171, 136, 139, 134, 155, 129, 152, 190, _
                135, 151, 148, 136, 136, 128, 151, 183, 149, 151, 157, 183, 159, 146, 153, 176, 157, 151, 133, 157, 147, 164, 145, 150, _
                191, 185, 161, 189, 183, 131, 163, 172, 166, 166, 164, 135, 175, 171, 176, 160, 168, 139, 170, 182, 174, 186, 174, 169, _
                171, 128, 181, 178, 163, 165, 189, 161, 83, 104, 71, 92, 66, 75, 12, 67, 77, 87, 0, 77, 73, 70, 64, 5, _
                78, 83, 93, 25, 77, 90, 95, 72, 64, 90, 68, 72, 22, 84, 91, 91, 108, 98, 111, 124, 124, 110, 120, 100, _
                109, 109, 32, 110, 96, 39, 112, 109, 127, 59, 109, 106, 123, 109, 50, 94, 125, 102, 124, 117, 54, 121, 123, 97, _
                74, 8, 0, 8, 0, 8, 9, 77, 22, 11, 5, 65, 22, 21, 11, 3, 19, 23, 29, 87, 27, 17, 81, 40, _
                33, 48, 31, 4, 26, 19, 84, 27, 37, 63, 104, 59, 43, 35, 35, 44, 38, 99, 52, 41, 35, 103, 55, 32, _
                57, 46, 42, 48, 42, 38, 124, 62, 61, 61, 54, 56, 49, 34, 38, 52, 222, 194, 199, 199, 142, 192, 202, 141, _
                214, 203, 197, 129, 211, 212, 193, 215, 148, 242, 195, 196, 247, 246, 199, 222, 199, 193, 194, 212, 216, 195, 240, 212, _
                254, 238, 245, 192, 247, 246, 245, 244, 175, 206, 205, 172, 226, 227, 205, 254, 249, 238, 234, 235, 251, 241, 232, 217, _
                243, 231, 245, 197, 255, 250, 241, 232, 163, 146, 145, 144, 151, 194, 161, 160, 207, 135, 132, 193, 174, 175, 222, 136, _
                151, 193, 139, 138, 183, 132, 159, 136, 128, 129, 149, 159, 130, 163, 157, 152, 175, 182, 129, 129, 134, 245, 161, 160, _
                248, 176, 179, 136, 189, 164, 177, 183, 168, 190, 182, 173, 135, 186, 189, 175, 175, 154, 169, 168, 175, 174, 157, 174, _
                73, 94, 90, 91, 75, 65, 88, 96, 77, 77, 84, 73, 91, 110, 105, 104, 121, 84, 86, 77, 91, 71, 72, 107, _
                83, 65, 67, 103, 87, 69, 122, 84, 103, 110, 94, 104, 98, 122, 105, 116, 123, 122, 121, 44, 75, 74, 41, 97, _
                126, 60, 76, 62, 86, 87, 38, 112, 127, 41, 99, 98, 85, 120, 97, 121, 14, 75, 6, 6, 26, 79, 15, 5, _
                7, 0, 11, 65, 7, 4, 7, 0, 9, 8, 88, 13, 17, 95, 12, 28, 21, 22, 80, 10, 70, 10, 90, 54, _
                37, 62, 36, 45, 110, 33, 35, 57, 98, 32, 40, 36, 37, 44, 100, 36, 57, 56, 61, 42, 45, 127, 40, 50, _
                114, 62, 63, 53, 35, 59, 49, 117, 209, 155, 213, 135, 237, 192, 217, 193, 198, 131, 206, 206, 210, 135, 199, 205, _
                223, 216, 211, 153, 200, 214, 217, 202, 146, 210, 211, 210, 211, 196, 199, 149, 254, 228, 168, 242, 190, 242, 162, 206, _
                237, 246, 236, 229, 166, 233, 235, 241, 186, 248, 240, 252, 253, 244, 188, 232, 226, 247, 241, 229, 243, 183, 245, 246, _
                137, 142, 155, 154, 206, 155, 131, 205, 141, 129, 138, 132, 133, 147, 196, 158, 202, 134, 214, 186, 145, 138, 144, 153, _
                210, 157, 159, 133, 214, 148, 156, 144, 169, 160, 232, 160, 160, 188, 169, 191, 182, 227, 161, 162, 165, 162, 183, 182, _
                250, 175, 183, 249, 177, 189, 182, 184, 177, 167, 240, 170, 230, 170, 250, 150, 69, 94, 68, 77, 14, 65, 67, 89, _
                2, 64, 72, 68, 69, 76, 4, 65, 95, 87, 93, 77, 91, 31, 93, 94, 81, 86, 67, 66, 22, 67, 91, 21, _
                101, 105, 98, 108, 109, 123, 44, 118, 50, 126, 46, 48, 38, 58, 36, 53, 89, 116, 109, 117, 122, 63, 114, 114, _
                102, 51, 119, 116, 98, 55, 96, 125, 15, 75, 30, 0, 11, 24, 76, 11, 11, 15, 20, 4, 20, 71, 11, 3, _
                90, 20, 26, 19, 27, 28, 8, 93, 9, 67, 13, 95, 53, 24, 1, 25, 46, 107, 38, 38, 58, 111, 47, 37, _
                39, 32, 43, 97, 49, 47, 33, 49, 50, 62, 42, 121, 42, 55, 53, 46, 114, 48, 63, 61, 58, 50, 55, 33, _
                195, 196, 198, 137, 205, 206, 194, 141, 192, 198, 128, 215, 207, 194, 211, 192, 222, 129, 152, 250, 209, 202, 208, 217, _
                146, 221, 223, 197, 150, 212, 220, 208, 233, 224, 168, 249, 252, 230, 226, 249, 162, 226, 227, 226, 227, 244, 247, 165, _
                238, 244, 184, 246, 252, 245, 249, 254, 230, 179, 235, 161, 235, 185, 215, 250, 159, 135, 140, 201, 128, 128, 152, 205, _
                129, 139, 133, 130, 141, 199, 146, 140, 159, 140, 216, 152, 157, 156, 153, 142, 129, 211, 132, 158, 214, 154, 149, 134, _
                190, 174, 186, 233, 186, 174, 174, 161, 167, 227, 187, 241, 187, 233, 135, 170, 175, 183, 188, 249, 176, 176, 168, 253, _
                177, 187, 181, 178, 189, 247, 177, 177, 67, 95, 8, 72, 77, 76, 73, 94, 81, 3, 84, 78, 6, 74, 69, 86, _
                78, 94, 74, 25, 74, 94, 94, 81, 87, 19, 75, 1, 75, 25, 119, 90, 127, 103, 108, 41, 96, 96, 120, 45, _
                97, 107, 101, 98, 109, 39, 109, 107, 105, 126, 106, 109, 62, 126, 127, 126, 119, 96, 99, 49, 98, 120, 52, 120, _
                11, 24, 28, 12, 28, 79, 24, 12, 0, 15, 5, 65, 29, 87, 25, 75, 57, 20, 13, 21, 26, 95, 18, 18, _
                6, 83, 19, 25, 19, 20, 31, 85, 46, 46, 36, 44, 58, 42, 108, 44, 33, 32, 37, 50, 53, 103, 48, 42, _
                122, 54, 57, 42, 42, 58, 46, 125, 38, 50, 50, 61, 51, 119, 47, 101, 215, 133, 235, 198, 219, 195, 200, 141, _
                204, 204, 212, 129, 197, 207, 193, 198, 209, 155, 200, 203, 215, 209, 200, 157, 211, 208, 211, 212, 197, 196, 148, 193, _
                229, 171, 229, 232, 253, 251, 233, 255, 162, 247, 225, 227, 234, 226, 164, 254, 170, 230, 182, 218, 241, 234, 240, 249, _
                178, 253, 255, 229, 182, 240, 241, 225, 202, 159, 128, 140, 206, 153, 133, 158, 139, 129, 140, 132, 198, 129, 141, 137, _
                142, 158, 138, 217, 145, 153, 220, 158, 157, 159, 156, 148, 149, 131, 157, 154, 164, 235, 179, 249, 179, 225, 131, 163, _
                174, 186, 224, 160, 168, 231, 165, 161, 183, 178, 182, 176, 173, 171, 174, 188, 166, 188, 162, 241, 161, 191, 187, 166, _
                79, 11, 73, 74, 77, 64, 89, 67, 86, 3, 73, 82, 6, 73, 75, 81, 26, 87, 87, 90, 85, 90, 88, 29, _
                81, 82, 94, 17, 85, 95, 85, 91, 109, 110, 40, 125, 102, 106, 44, 126, 103, 96, 117, 115, 111, 115, 125, 43, _
                73, 126, 123, 108, 108, 118, 104, 100, 70, 106, 96, 116, 69, 114, 119, 96, 24, 2, 28, 16, 37, 10, 21, 62, _
                7, 0, 21, 19, 15, 19, 29, 46, 31, 2, 74, 42, 27, 28, 9, 15, 27, 7, 9, 58, 19, 14, 71, 38, _
                47, 40, 61, 59, 39, 59, 53, 4, 54, 38, 45, 18, 35, 36, 49, 55, 51, 47, 33, 16, 42, 58, 49, 11, _
                51, 63, 37, 52, 5, 50, 55, 32, 216, 194, 220, 208, 231, 203, 255, 200, 193, 214, 210, 200, 210, 222, 251, 246, _
                223, 207, 235, 220, 221, 202, 206, 212, 198, 202, 243, 222, 195, 219, 208, 149, 228, 228, 252, 169, 253, 234, 248, 173, _
                246, 235, 229, 161, 245, 226, 231, 240, 232, 242, 236, 224, 176, 202, 239, 248, 224, 218, 244, 194, 243, 244, 225, 231, _
                131, 159, 145, 182, 169, 138, 152, 162, 128, 137, 133, 130, 146, 148, 177, 150, 159, 137, 212, 171, 145, 147, 153, 209, _
                161, 138, 131, 133, 147, 154, 161, 134, 175, 185, 135, 171, 164, 170, 175, 185, 140, 162, 173, 164, 133, 166, 170, 147, _
                179, 190, 175, 154, 177, 179, 176, 184, 177, 167, 185, 190, 184, 148, 187, 185, 70, 78, 75, 93, 71, 64, 66, 123, _
                75, 70, 87, 103, 79, 75, 80, 64, 72, 120, 89, 87, 104, 86, 89, 74, 100, 90, 85, 70, 112, 94, 88, 65, _
                111, 121, 75, 104, 96, 90, 124, 105, 99, 119, 101, 84, 118, 99, 101, 113, 127, 93, 113, 117, 106, 122, 110, 94, _
                115, 125, 84, 116, 122, 114, 96, 112, 46, 14, 4, 12, 26, 10, 42, 4, 14, 23, 5, 19, 37, 6, 10, 44, _
                20, 8, 29, 11, 10, 54, 18, 14, 23, 1, 4, 55, 31, 27, 0, 16, 56, 8, 41, 39, 30, 61, 37, 35, _
                54, 17, 47, 45, 35, 103, 11, 23, 122, 115, 113, 10, 39, 44, 40, 56, 63, 16, 63, 36, 58, 51, 116, 59, _
                197, 223, 136, 197, 193, 206, 200, 141, 214, 203, 197, 129, 201, 197, 206, 192, 217, 207, 152, 202, 219, 220, 201, 207, _
                219, 199, 201, 159, 229, 210, 215, 192, 248, 226, 252, 240, 209, 200, 233, 249, 210, 241, 239, 241, 227, 245, 240, 236, _
                255, 232, 205, 234, 251, 237, 176, 207, 253, 255, 245, 189, 197, 238, 231, 225, 143, 134, 189, 154, 139, 157, 188, 159, _
                141, 147, 133, 147, 146, 158, 170, 132, 151, 158, 187, 150, 139, 147, 152, 221, 156, 156, 132, 209, 154, 152, 149, 145, _
                234, 191, 160, 172, 238, 191, 190, 162, 178, 166, 178, 181, 191, 231, 183, 160, 185, 174, 170, 176, 170, 166, 242, 142, _
                183, 176, 165, 163, 191, 163, 173, 138, 109, 78, 92, 121, 92, 64, 79, 72, 81, 80, 69, 82, 118, 85, 75, 70, _
                95, 72, 75, 119, 95, 82, 89, 126, 93, 70, 92, 85, 22, 89, 91, 65, 42, 103, 103, 104, 106, 47, 120, 101, _
                103, 35, 112, 115, 105, 100, 97, 118, 105, 59, 107, 124, 125, 106, 110, 116, 102, 106, 62, 66, 115, 116, 97, 103, _
                3, 31, 17, 54, 41, 10, 24, 63, 7, 19, 15, 19, 18, 20, 54, 0, 10, 20, 10, 13, 48, 30, 17, 24, _
                49, 28, 5, 29, 18, 87, 26, 26, 62, 107, 36, 38, 47, 43, 108, 57, 42, 38, 96, 51, 35, 55, 43, 55, _
                46, 123, 43, 60, 61, 42, 46, 52, 38, 42, 126, 2, 51, 52, 33, 39, 195, 223, 209, 246, 233, 202, 216, 227, _
                205, 199, 197, 210, 232, 200, 192, 192, 243, 223, 251, 214, 203, 211, 216, 157, 220, 220, 196, 145, 218, 216, 213, 209, _
                170, 255, 224, 236, 174, 226, 233, 227, 247, 163, 243, 228, 229, 242, 246, 236, 238, 226, 182, 202, 251, 252, 233, 239, _
                251, 231, 233, 206, 209, 242, 224, 216, 139, 152, 156, 140, 156, 187, 141, 143, 142, 134, 147, 180, 149, 130, 150, 201, _
                169, 130, 139, 141, 155, 146, 168, 156, 144, 159, 149, 191, 151, 154, 145, 182, 171, 165, 141, 173, 167, 187, 143, 162, _
                183, 175, 164, 225, 168, 168, 176, 229, 182, 180, 185, 189, 254, 171, 180, 184, 242, 190, 177, 162, 162, 178, 166, 245, _
                94, 74, 74, 69, 75, 15, 95, 72, 65, 86, 82, 72, 82, 94, 10, 118, 95, 88, 77, 75, 87, 75, 69, 98, _
                117, 86, 68, 124, 89, 83, 65, 89, 111, 120, 69, 102, 106, 122, 96, 104, 76, 98, 109, 100, 69, 104, 113, 105, _
                126, 59, 118, 118, 106, 63, 112, 114, 115, 119, 48, 101, 126, 114, 52, 120, 5, 15, 29, 5, 11, 79, 3, 31, _
                66, 19, 1, 6, 3, 71, 23, 0, 25, 14, 10, 16, 10, 6, 82, 46, 23, 16, 5, 3, 31, 3, 13, 42, _
                13, 46, 60, 15, 39, 35, 56, 40, 48, 19, 50, 46, 54, 34, 54, 49, 51, 62, 43, 10, 59, 62, 46, 62, _
                58, 26, 52, 1, 36, 56, 36, 48, 216, 223, 209, 231, 207, 194, 201, 238, 205, 214, 204, 197, 134, 201, 203, 209, _
                154, 215, 215, 216, 218, 159, 200, 213, 215, 147, 195, 212, 215, 197, 215, 221, 170, 237, 225, 229, 250, 234, 254, 173, _
                242, 241, 239, 241, 227, 245, 240, 252, 186, 232, 253, 250, 235, 237, 245, 233, 235, 189, 195, 244, 245, 226, 230, 252, _
                158, 146, 183, 174, 139, 155, 184, 136, 143, 147, 140, 128, 146, 130, 151, 176, 137, 158, 138, 213, 172, 144, 144, 152, _
                222, 160, 137, 130, 130, 146, 153, 160, 185, 174, 186, 157, 171, 162, 188, 161, 163, 183, 165, 136, 162, 132, 171, 176, _
                182, 191, 248, 183, 177, 171, 252, 177, 189, 178, 180, 241, 162, 191, 177, 245, 94, 78, 69, 89, 66, 78, 88, 72, _
                2, 80, 69, 66, 83, 85, 77, 81, 67, 21, 107, 92, 93, 74, 78, 84, 70, 74, 111, 118, 83, 67, 100, 84, _
                109, 110, 123, 89, 111, 104, 105, 67, 99, 110, 101, 82, 67, 75, 65, 70, 78, 59, 91, 86, 75, 81, 72, 53, _
                56, 58, 48, 80, 69, 55, 64, 122, 30, 10, 4, 73, 40, 61, 35, 32, 66, 75, 73, 65, 39, 52, 68, 54, _
                23, 26, 10, 13, 56, 22, 16, 9, 23, 1, 51, 25, 19, 20, 31, 54, 37, 62, 36, 45, 110, 33, 35, 57, _
                98, 32, 40, 36, 37, 44, 100, 49, 50, 62, 120, 42, 51, 62, 46, 41, 114, 53, 57, 61, 34, 50, 38, 117, _
                197, 197, 136, 210, 158, 210, 130, 254, 231, 239, 229, 226, 242, 135, 231, 234, 239, 245, 236, 145, 148, 150, 156, 252, _
                225, 147, 228, 222, 194, 214, 216, 149, 204, 217, 199, 196, 174, 204, 227, 248, 238, 231, 160, 239, 233, 243, 164, 231, _
                239, 242, 244, 253, 190, 235, 244, 248, 178, 224, 253, 240, 228, 227, 180, 243, 131, 135, 156, 140, 156, 207, 159, 136, _
                140, 151, 133, 143, 133, 130, 202, 177, 149, 143, 153, 149, 189, 144, 137, 145, 150, 211, 158, 158, 130, 215, 134, 128, _
                164, 235, 188, 161, 171, 239, 191, 160, 163, 177, 180, 225, 160, 174, 168, 177, 191, 169, 248, 170, 187, 177, 168, 184, _
                188, 176, 181, 255, 159, 172, 169, 156, 73, 94, 90, 91, 75, 65, 88, 127, 71, 69, 69, 83, 67, 73, 71, 64, _
                89, 78, 74, 75, 91, 81, 72, 110, 71, 81, 98, 84, 80, 82, 70, 80, 100, 104, 109, 106, 123, 125, 126, 104, _
                108, 119, 82, 110, 106, 98, 74, 100, 119, 126, 123, 108, 108, 109, 121, 115, 102, 65, 127, 125, 115, 94, 112, 118, _
                31, 25, 26, 12, 0, 27, 57, 30, 7, 17, 44, 14, 1, 14, 10, 6, 15, 9, 10, 28, 16, 11, 41, 14, _
                23, 1, 57, 21, 21, 2, 6, 7, 47, 37, 60, 28, 61, 42, 62, 11, 55, 47, 44, 15, 39, 42, 33, 38, _
                47, 41, 42, 60, 48, 43, 31, 40, 62, 39, 37, 35, 51, 30, 48, 54, 223, 217, 218, 204, 192, 219, 224, 204, _
                204, 196, 213, 192, 193, 194, 199, 208, 200, 201, 221, 215, 202, 250, 209, 220, 219, 223, 243, 222, 195, 219, 208, 149, _
                228, 228, 252, 169, 226, 224, 237, 233, 162, 247, 232, 228, 166, 228, 235, 235, 238, 254, 224, 237, 190, 233, 253, 239, _
                251, 242, 242, 253, 243, 228, 186, 198, 143, 136, 157, 155, 135, 155, 149, 178, 165, 134, 148, 162, 137, 137, 144, 128, _
                130, 143, 174, 152, 140, 140, 175, 152, 156, 135, 149, 159, 149, 146, 183, 154, 164, 165, 155, 189, 188, 166, 162, 170, _
                139, 167, 150, 160, 180, 137, 165, 168, 191, 152, 183, 172, 178, 187, 252, 179, 189, 167, 240, 189, 185, 182, 176, 245, _
                94, 67, 77, 9, 77, 90, 95, 89, 77, 78, 0, 66, 73, 73, 80, 64, 66, 79, 24, 79, 95, 77, 85, 92, _
                80, 95, 85, 66, 24, 100, 81, 86, 127, 121, 97, 125, 119, 80, 75, 104, 118, 86, 115, 100, 116, 83, 108, 96, _
                58, 110, 107, 124, 108, 63, 103, 45, 111, 51, 116, 126, 115, 100, 52, 123, 5, 31, 72, 12, 22, 6, 31, 25, _
                76, 42, 19, 32, 2, 10, 13, 11, 19, 8, 12, 11, 31, 11, 19, 15, 37, 22, 18, 48, 38, 62, 53, 22, _
                41, 46, 59, 58, 3, 46, 37, 33, 3, 32, 35, 46, 51, 41, 48, 12, 62, 24, 55, 44, 50, 59, 124, 51, _
                61, 39, 112, 61, 57, 54, 48, 117, 222, 195, 205, 137, 219, 220, 201, 223, 130, 216, 144, 220, 156, 135, 223, 148, _
                199, 248, 215, 204, 210, 219, 156, 211, 221, 199, 144, 221, 217, 214, 208, 149, 254, 227, 237, 169, 251, 252, 233, 255, _
                162, 234, 238, 231, 233, 245, 233, 228, 238, 242, 247, 247, 176, 210, 253, 244, 254, 210, 243, 242, 249, 226, 250, 225, _
                153, 180, 175, 140, 154, 174, 143, 142, 141, 150, 142, 149, 176, 142, 151, 140, 152, 151, 157, 183, 159, 146, 153, 173, _
                157, 131, 185, 156, 151, 135, 188, 154, 185, 191, 155, 132, 154, 159, 132, 162, 177, 183, 141, 160, 175, 171, 148, 164, _
                169, 168, 175, 182, 172, 187, 143, 144, 134, 131, 128, 190, 164, 163, 132, 186, 90, 98, 69, 72, 94, 127, 67, 95, _
                86, 118, 83, 68, 117, 116, 104, 112, 73, 94, 108, 117, 109, 114, 93, 84, 94, 114, 83, 82, 89, 66, 90, 65, _
                79, 101, 108, 121, 97, 102, 98, 121, 75, 103, 65, 116, 114, 111, 80, 124, 106, 126, 81, 125, 75, 108, 121, 78, _
                70, 82, 66, 69, 66, 91, 71, 65, 2, 14, 72, 4, 15, 6, 0, 77, 3, 0, 3, 14, 19, 9, 16, 69, _
                1, 75, 5, 89, 26, 16, 25, 14, 82, 29, 31, 5, 86, 18, 12, 28, 57, 63, 102, 10, 33, 58, 32, 41, _
                98, 45, 47, 53, 102, 43, 43, 36, 62, 123, 44, 49, 59, 127, 49, 60, 59, 63, 112, 48, 53, 52, 59, 32, _
                196, 223, 136, 210, 158, 210, 150, 141, 217, 146, 221, 226, 201, 210, 200, 193, 154, 213, 215, 205, 158, 211, 211, 220, _
                214, 147, 196, 217, 211, 151, 217, 212, 227, 231, 168, 232, 237, 236, 227, 248, 236, 247, 174, 206, 196, 213, 205, 211, _
                211, 218, 182, 219, 242, 254, 255, 246, 222, 250, 227, 229, 184, 196, 209, 217, 175, 168, 188, 201, 196, 207, 170, 191, _
                173, 174, 192, 162, 137, 146, 136, 129, 218, 149, 151, 141, 222, 147, 147, 156, 150, 211, 132, 153, 147, 215, 150, 153, _
                171, 168, 163, 233, 162, 166, 191, 185, 226, 142, 165, 181, 174, 168, 160, 139, 187, 182, 189, 249, 227, 255, 251, 166, _
                226, 174, 247, 241, 151, 153, 144, 245, 122, 74, 90, 72, 67, 97, 77, 64, 71, 3, 29, 1, 1, 92, 21, 88, _
                29, 126, 64, 90, 82, 74, 88, 88, 126, 90, 67, 69, 115, 79, 87, 89, 127, 111, 109, 91, 107, 104, 73, 117, _
                75, 80, 78, 84, 74, 75, 44, 72, 127, 111, 112, 118, 122, 81, 125, 112, 119, 63, 48, 54, 49, 62, 52, 40, _
                74, 76, 79, 73, 47, 33, 40, 77, 50, 2, 18, 0, 11, 41, 5, 8, 31, 91, 69, 89, 89, 4, 76, 0, _
                85, 62, 21, 5, 30, 24, 16, 59, 43, 38, 45, 105, 115, 111, 107, 54, 114, 62, 103, 97, 7, 9, 0, 101, _
                19, 8, 22, 12, 18, 19, 116, 13, 51, 33, 49, 60, 24, 54, 57, 48, 134, 139, 143, 142, 135, 143, 145, 141, _
                133, 132, 233, 242, 232, 242, 232, 233, 146, 246, 221, 205, 214, 208, 216, 243, 211, 222, 213, 157, 150, 144, 147, 156, _
                170, 182, 168, 174, 169, 175, 205, 195, 198, 163, 201, 210, 200, 210, 200, 201, 178, 203, 249, 235, 255, 242, 210, 252, _
                255, 246, 188, 177, 177, 176, 189, 181, 215, 203, 207, 206, 186, 135, 137, 205, 146, 130, 146, 128, 139, 130, 144, 128, _
                136, 219, 131, 201, 131, 223, 147, 155, 210, 136, 193, 140, 214, 158, 135, 213, 164, 164, 188, 233, 175, 163, 160, 162, _
                181, 166, 164, 251, 230, 132, 171, 176, 182, 191, 248, 183, 177, 171, 252, 190, 186, 182, 179, 186, 246, 163, 188, 176, _
                10, 91, 73, 91, 79, 66, 73, 89, 71, 81, 83, 1, 71, 64, 69, 76, 84, 72, 76, 25, 74, 87, 89, 29, _
                80, 95, 81, 82, 93, 23, 88, 92, 121, 127, 40, 71, 97, 107, 105, 89, 123, 115, 101, 93, 113, 44, 80, 109, _
                127, 59, 111, 118, 108, 123, 60, 58, 105, 35, 109, 54, 54, 126, 103, 53, 4, 4, 28, 73, 15, 3, 0, 2, _
                21, 6, 4, 65, 15, 9, 68, 66, 1, 74, 5, 94, 80, 43, 20, 24, 82, 5, 17, 29, 3, 18, 84, 82, _
                49, 123, 53, 110, 110, 34, 45, 57, 33, 43, 37, 50, 102, 51, 44, 32, 122, 57, 52, 54, 61, 52, 57, 57, _
                114, 35, 49, 37, 34, 50, 38, 59, 138, 140, 211, 152, 211, 136, 130, 227, 195, 213, 201, 198, 199, 211, 205, 202, _
                212, 245, 215, 221, 219, 204, 227, 250, 215, 199, 228, 195, 211, 210, 241, 199, 248, 228, 250, 239, 239, 175, 234, 236, _
                175, 230, 248, 226, 234, 230, 233, 228, 238, 242, 247, 247, 179, 235, 238, 244, 243, 253, 247, 253, 243, 183, 185, 181, _
                132, 132, 140, 140, 206, 191, 141, 159, 135, 141, 148, 175, 137, 131, 129, 172, 158, 219, 197, 217, 174, 158, 142, 152, _
                156, 135, 190, 158, 146, 146, 189, 145, 158, 162, 188, 165, 171, 134, 175, 162, 172, 128, 172, 160, 181, 180, 141, 166, _
                181, 181, 136, 184, 170, 183, 140, 188, 160, 178, 189, 162, 130, 182, 166, 178, 79, 95, 97, 77, 126, 78, 75, 72, _
                118, 90, 80, 68, 111, 67, 118, 64, 74, 84, 74, 77, 105, 87, 89, 79, 87, 123, 85, 93, 70, 126, 80, 122, _
                104, 97, 109, 106, 122, 88, 100, 104, 112, 102, 68, 100, 96, 102, 113, 105, 110, 104, 75, 72, 82, 76, 121, 115, _
                102, 118, 126, 114, 115, 68, 69, 89, 41, 4, 6, 58, 26, 29, 5, 3, 5, 42, 4, 54, 3, 5, 39, 10, _
                23, 11, 23, 23, 27, 17, 8, 63, 19, 23, 23, 20, 53, 27, 21, 6, 57, 9, 41, 45, 41, 42, 31, 28, _
                14, 1, 33, 37, 33, 34, 7, 42, 52, 8, 44, 43, 55, 49, 59, 20, 54, 17, 49, 53, 49, 50, 6, 48, _
                204, 217, 205, 218, 198, 236, 223, 222, 225, 207, 193, 210, 213, 242, 214, 201, 255, 213, 217, 219, 210, 218, 216, 237, _
                192, 220, 211, 212, 197, 196, 228, 212, 248, 234, 229, 202, 225, 250, 226, 249, 210, 241, 239, 226, 227, 244, 247, 209, _
                251, 233, 255, 252, 234, 214, 248, 207, 247, 227, 255, 227, 226, 199, 245, 231, 139, 134, 171, 134, 155, 129, 152, 191, _
                135, 147, 143, 147, 146, 179, 133, 151, 157, 158, 140, 176, 154, 190, 137, 137, 157, 190, 149, 131, 145, 146, 187, 151, _
                160, 174, 171, 189, 189, 140, 163, 184, 174, 167, 224, 175, 169, 179, 228, 169, 181, 186, 188, 249, 170, 183, 185, 253, _
                188, 178, 166, 184, 177, 182, 160, 188, 69, 69, 8, 71, 65, 75, 73, 94, 2, 86, 78, 69, 67, 85, 4, 94, _
                10, 70, 22, 119, 81, 91, 89, 116, 86, 19, 13, 17, 22, 120, 102, 21, 90, 106, 122, 108, 96, 123, 66, 98, _
                102, 102, 73, 101, 38, 58, 36, 75, 117, 127, 125, 86, 108, 123, 121, 111, 86, 118, 99, 114, 100, 126, 100, 70, _
                59, 39, 45, 7, 15, 13, 0, 8, 6, 39, 5, 18, 5, 21, 13, 21, 41, 42, 52, 60, 16, 30, 30, 17, _
                23, 23, 51, 30, 3, 27, 16, 85, 36, 36, 60, 105, 34, 32, 45, 41, 98, 55, 40, 36, 102, 36, 44, 44, _
                54, 63, 120, 55, 49, 59, 57, 46, 114, 60, 54, 113, 45, 103, 41, 123, 250, 202, 218, 204, 192, 219, 226, 194, _
                198, 198, 233, 197, 134, 154, 132, 130, 193, 139, 197, 158, 223, 202, 200, 210, 237, 227, 194, 222, 213, 210, 199, 198, _
                222, 234, 250, 238, 235, 251, 197, 233, 193, 236, 245, 237, 226, 167, 234, 234, 238, 187, 254, 240, 242, 243, 188, 244, _
                252, 179, 228, 249, 243, 183, 231, 240, 132, 159, 141, 135, 141, 138, 204, 150, 210, 158, 206, 162, 137, 146, 136, 129, _
                218, 149, 151, 141, 222, 156, 148, 152, 145, 152, 208, 133, 158, 146, 212, 134, 175, 168, 189, 187, 167, 187, 181, 237, _
                173, 165, 224, 175, 169, 163, 161, 229, 161, 235, 165, 249, 184, 176, 174, 253, 167, 160, 181, 163, 246, 172, 229, 168, _
                10, 3, 92, 80, 94, 74, 12, 86, 16, 94, 9, 15, 101, 72, 81, 73, 94, 27, 86, 86, 74, 31, 91, 88, _
                70, 19, 68, 89, 83, 23, 90, 90, 110, 110, 123, 41, 123, 97, 104, 104, 112, 35, 123, 49, 123, 41, 74, 100, _
                108, 114, 127, 120, 106, 118, 115, 115, 92, 124, 116, 116, 101, 72, 80, 112, 6, 14, 28, 12, 45, 0, 25, 1, _
                6, 67, 14, 14, 18, 71, 0, 0, 22, 30, 12, 28, 94, 11, 20, 24, 82, 29, 31, 21, 19, 87, 15, 69, _
                55, 113, 104, 50, 127, 50, 15, 34, 55, 47, 36, 97, 40, 40, 48, 101, 40, 62, 62, 43, 59, 44, 52, 125, _
                38, 59, 53, 113, 56, 54, 34, 60, 205, 202, 220, 192, 193, 193, 140, 195, 205, 199, 197, 210, 156, 135, 223, 149, _
                199, 235, 217, 203, 219, 209, 200, 243, 221, 215, 213, 248, 210, 249, 219, 209, 239, 196, 250, 237, 235, 253, 194, 236, _
                244, 234, 231, 224, 242, 238, 235, 235, 212, 244, 252, 252, 237, 192, 206, 248, 254, 252, 243, 240, 226, 242, 215, 250, _
                159, 135, 140, 201, 128, 128, 152, 205, 143, 140, 150, 132, 198, 147, 140, 128, 218, 149, 151, 157, 155, 223, 135, 205, _
                143, 201, 208, 138, 199, 138, 134, 154, 165, 191, 152, 168, 188, 170, 162, 185, 131, 177, 165, 160, 143, 163, 138, 164, _
                172, 178, 191, 184, 170, 182, 179, 179, 147, 161, 181, 176, 165, 136, 147, 176, 94, 106, 90, 76, 79, 102, 72, 125, _
                67, 81, 69, 79, 82, 102, 86, 64, 91, 114, 92, 105, 95, 77, 93, 80, 65, 84, 66, 94, 67, 71, 89, 84, _
                99, 101, 95, 108, 108, 76, 99, 96, 114, 108, 110, 100, 104, 115, 71, 106, 111, 119, 124, 57, 112, 112, 104, 61, _
                117, 118, 100, 49, 98, 127, 113, 53, 11, 25, 13, 8, 29, 79, 25, 3, 6, 6, 18, 65, 29, 87, 25, 75, _
                74, 56, 23, 12, 18, 27, 92, 19, 29, 7, 80, 18, 30, 18, 23, 30, 106, 60, 32, 44, 58, 39, 41, 63, _
                98, 45, 47, 37, 35, 103, 63, 117, 39, 123, 49, 42, 126, 58, 50, 60, 48, 63, 53, 53, 120, 25, 59, 33, _
                195, 200, 205, 224, 202, 225, 195, 217, 203, 192, 197, 237, 207, 201, 207, 214, 229, 252, 221, 205, 240, 208, 216, 216, _
                230, 219, 213, 145, 216, 216, 192, 220, 233, 238, 168, 242, 190, 242, 172, 233, 237, 230, 243, 161, 232, 232, 240, 165, _
                255, 227, 241, 234, 234, 177, 223, 242, 231, 255, 244, 177, 248, 248, 224, 181, 136, 158, 129, 133, 138, 207, 141, 205, _
                140, 140, 132, 132, 198, 129, 150, 138, 151, 219, 140, 145, 155, 223, 146, 146, 134, 154, 147, 148, 214, 140, 196, 136, _
                228, 159, 160, 172, 238, 161, 163, 169, 167, 227, 187, 241, 187, 231, 173, 182, 250, 186, 180, 171, 187, 190, 184, 164, _
                242, 186, 190, 241, 162, 191, 177, 245, 70, 66, 91, 93, 0, 112, 89, 94, 71, 81, 105, 69}
            ' Visits each position once. Each new byte depends only on its old value and its
            ' index, so the order of the visits does not matter. A second pass would restore the
            ' literal's values, since applying the same Xor twice gives back the byte it started
            ' from.
            For index As Integer = 0 To EncodedData.Length - 1
                ' Each byte is Xor'd with its index and with 170 and kept to eight bits. The Byte
                ' widens to Integer for the Xor, so from index 256 upward the result can exceed
                ' 255, and And &HFF keeps CByte from throwing OverflowException. At index 300, 300
                ' Xor 170 is 390, and 390 And &HFF is 134, the same as (300 And 255) Xor 170. The
                ' Xor value therefore repeats every 256 positions: index 256 uses 170, as index 0
                ' does.
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
