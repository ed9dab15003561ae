Imports System.Runtime.InteropServices

Namespace Resources
    ''' <summary>
    ''' Holds 249 strings, in slots 0 to 248, packed back to back in one byte array. Each GetStringN
    ''' decodes its own range as UTF-8 on first call and caches the result. The ranges are
    ''' contiguous: each offset is the previous offset plus its length. Changing one entry's length
    ''' therefore means shifting every later offset and the bytes. Lengths count bytes, not
    ''' characters.
    ''' </summary>
    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class StringTable

        ''' <summary>
        ''' Transformed in place once by the shared constructor. Decode only ever reads the
        ''' transformed bytes, never the literal values.
        ''' </summary>
        Friend Shared EncodedData As Byte()
        ''' <summary>
        ''' One slot per getter, Nothing until that entry is first decoded. The If() in each getter
        ''' treats Nothing as not yet decoded.
        ''' </summary>
        Friend Shared DecodedStrings As String()

        ''' <summary>
        ''' Decodes length bytes starting at offset and stores them in slot index before returning
        ''' them. The slot number and the offset are independent arguments that each getter
        ''' supplies. A range past the end of EncodedData makes GetString throw, and then nothing is
        ''' stored.
        ''' </summary>
        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            ' The store is not locked: two first calls at once both decode the same bytes and each
            ' writes an equal string.
            DecodedStrings(index) = text
            Return text
        End Function

        ''' <summary>
        ''' Decodes bytes 0 to 28, 29 long, once into slot 0. Extends.LinkedServers uses this string
        ''' as its MemoryCache key.
        ''' </summary>
        Public Shared Function GetString0() As String
            Return If(DecodedStrings(0), Decode(0, 0, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 29 to 67, 39 long, once into slot 1.
        ''' </summary>
        Public Shared Function GetString1() As String
            Return If(DecodedStrings(1), Decode(1, 29, 39))
        End Function

        ''' <summary>
        ''' Decodes bytes 68 to 80, 13 long, once into slot 2.
        ''' </summary>
        Public Shared Function GetString2() As String
            Return If(DecodedStrings(2), Decode(2, 68, 13))
        End Function

        ''' <summary>
        ''' Decodes byte 81 alone, once into slot 3.
        ''' </summary>
        Public Shared Function GetString3() As String
            Return If(DecodedStrings(3), Decode(3, 81, 1))
        End Function

        ''' <summary>
        ''' Decodes byte 82 alone, once into slot 4.
        ''' </summary>
        Public Shared Function GetString4() As String
            Return If(DecodedStrings(4), Decode(4, 82, 1))
        End Function

        ''' <summary>
        ''' A zero-length range at 83 gives an empty string. That is not Nothing, so it is cached
        ''' after the first call like the others. GetString6 also starts at 83.
        ''' </summary>
        Public Shared Function GetString5() As String
            Return If(DecodedStrings(5), Decode(5, 83, 0))
        End Function

        ''' <summary>
        ''' Decodes bytes 83 to 92, 10 long, once into slot 6.
        ''' </summary>
        Public Shared Function GetString6() As String
            Return If(DecodedStrings(6), Decode(6, 83, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 93 to 104, 12 long, once into slot 7.
        ''' </summary>
        Public Shared Function GetString7() As String
            Return If(DecodedStrings(7), Decode(7, 93, 12))
        End Function

        ''' <summary>
        ''' Decodes bytes 105 to 107, 3 long, once into slot 8.
        ''' </summary>
        Public Shared Function GetString8() As String
            Return If(DecodedStrings(8), Decode(8, 105, 3))
        End Function

        ''' <summary>
        ''' Decodes bytes 108 to 119, 12 long, once into slot 9.
        ''' </summary>
        Public Shared Function GetString9() As String
            Return If(DecodedStrings(9), Decode(9, 108, 12))
        End Function

        ''' <summary>
        ''' Decodes bytes 120 to 121, 2 long, once into slot 10.
        ''' </summary>
        Public Shared Function GetString10() As String
            Return If(DecodedStrings(10), Decode(10, 120, 2))
        End Function

        ''' <summary>
        ''' Decodes byte 122 alone, once into slot 11.
        ''' </summary>
        Public Shared Function GetString11() As String
            Return If(DecodedStrings(11), Decode(11, 122, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 123 to 160, 38 long, once into slot 12.
        ''' </summary>
        Public Shared Function GetString12() As String
            Return If(DecodedStrings(12), Decode(12, 123, 38))
        End Function

        ''' <summary>
        ''' Decodes bytes 161 to 186, 26 long, once into slot 13.
        ''' </summary>
        Public Shared Function GetString13() As String
            Return If(DecodedStrings(13), Decode(13, 161, 26))
        End Function

        ''' <summary>
        ''' Decodes bytes 187 to 198, 12 long, once into slot 14.
        ''' </summary>
        Public Shared Function GetString14() As String
            Return If(DecodedStrings(14), Decode(14, 187, 12))
        End Function

        ''' <summary>
        ''' Decodes bytes 199 to 203, 5 long, once into slot 15.
        ''' </summary>
        Public Shared Function GetString15() As String
            Return If(DecodedStrings(15), Decode(15, 199, 5))
        End Function

        ''' <summary>
        ''' Decodes bytes 204 to 217, 14 long, once into slot 16.
        ''' </summary>
        Public Shared Function GetString16() As String
            Return If(DecodedStrings(16), Decode(16, 204, 14))
        End Function

        ''' <summary>
        ''' Decodes bytes 218 to 222, 5 long, once into slot 17.
        ''' </summary>
        Public Shared Function GetString17() As String
            Return If(DecodedStrings(17), Decode(17, 218, 5))
        End Function

        ''' <summary>
        ''' Decodes bytes 223 to 228, 6 long, once into slot 18.
        ''' </summary>
        Public Shared Function GetString18() As String
            Return If(DecodedStrings(18), Decode(18, 223, 6))
        End Function

        ''' <summary>
        ''' Decodes byte 229 alone, once into slot 19.
        ''' </summary>
        Public Shared Function GetString19() As String
            Return If(DecodedStrings(19), Decode(19, 229, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 230 to 231, 2 long, once into slot 20.
        ''' </summary>
        Public Shared Function GetString20() As String
            Return If(DecodedStrings(20), Decode(20, 230, 2))
        End Function

        ''' <summary>
        ''' Decodes bytes 232 to 233, 2 long, once into slot 21.
        ''' </summary>
        Public Shared Function GetString21() As String
            Return If(DecodedStrings(21), Decode(21, 232, 2))
        End Function

        ''' <summary>
        ''' Decodes bytes 234 to 236, 3 long, once into slot 22.
        ''' </summary>
        Public Shared Function GetString22() As String
            Return If(DecodedStrings(22), Decode(22, 234, 3))
        End Function

        ''' <summary>
        ''' Decodes bytes 237 to 266, 30 long, once into slot 23.
        ''' </summary>
        Public Shared Function GetString23() As String
            Return If(DecodedStrings(23), Decode(23, 237, 30))
        End Function

        ''' <summary>
        ''' Decodes bytes 267 to 298, 32 long, once into slot 24.
        ''' </summary>
        Public Shared Function GetString24() As String
            Return If(DecodedStrings(24), Decode(24, 267, 32))
        End Function

        ''' <summary>
        ''' Decodes bytes 299 to 321, 23 long, once into slot 25.
        ''' </summary>
        Public Shared Function GetString25() As String
            Return If(DecodedStrings(25), Decode(25, 299, 23))
        End Function

        ''' <summary>
        ''' Decodes bytes 322 to 357, 36 long, once into slot 26.
        ''' </summary>
        Public Shared Function GetString26() As String
            Return If(DecodedStrings(26), Decode(26, 322, 36))
        End Function

        ''' <summary>
        ''' Decodes bytes 358 to 390, 33 long, once into slot 27.
        ''' </summary>
        Public Shared Function GetString27() As String
            Return If(DecodedStrings(27), Decode(27, 358, 33))
        End Function

        ''' <summary>
        ''' Decodes bytes 391 to 435, 45 long, once into slot 28.
        ''' </summary>
        Public Shared Function GetString28() As String
            Return If(DecodedStrings(28), Decode(28, 391, 45))
        End Function

        ''' <summary>
        ''' Decodes bytes 436 to 465, 30 long, once into slot 29.
        ''' </summary>
        Public Shared Function GetString29() As String
            Return If(DecodedStrings(29), Decode(29, 436, 30))
        End Function

        ''' <summary>
        ''' Decodes bytes 466 to 497, 32 long, once into slot 30.
        ''' </summary>
        Public Shared Function GetString30() As String
            Return If(DecodedStrings(30), Decode(30, 466, 32))
        End Function

        ''' <summary>
        ''' Decodes bytes 498 to 530, 33 long, once into slot 31.
        ''' </summary>
        Public Shared Function GetString31() As String
            Return If(DecodedStrings(31), Decode(31, 498, 33))
        End Function

        ''' <summary>
        ''' Decodes bytes 531 to 567, 37 long, once into slot 32.
        ''' </summary>
        Public Shared Function GetString32() As String
            Return If(DecodedStrings(32), Decode(32, 531, 37))
        End Function

        ''' <summary>
        ''' Decodes bytes 568 to 603, 36 long, once into slot 33.
        ''' </summary>
        Public Shared Function GetString33() As String
            Return If(DecodedStrings(33), Decode(33, 568, 36))
        End Function

        ''' <summary>
        ''' Decodes bytes 604 to 642, 39 long, once into slot 34.
        ''' </summary>
        Public Shared Function GetString34() As String
            Return If(DecodedStrings(34), Decode(34, 604, 39))
        End Function

        ''' <summary>
        ''' Decodes bytes 643 to 671, 29 long, once into slot 35.
        ''' </summary>
        Public Shared Function GetString35() As String
            Return If(DecodedStrings(35), Decode(35, 643, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 672 to 695, 24 long, once into slot 36.
        ''' </summary>
        Public Shared Function GetString36() As String
            Return If(DecodedStrings(36), Decode(36, 672, 24))
        End Function

        ''' <summary>
        ''' Decodes bytes 696 to 709, 14 long, once into slot 37.
        ''' </summary>
        Public Shared Function GetString37() As String
            Return If(DecodedStrings(37), Decode(37, 696, 14))
        End Function

        ''' <summary>
        ''' Decodes bytes 710 to 721, 12 long, once into slot 38.
        ''' </summary>
        Public Shared Function GetString38() As String
            Return If(DecodedStrings(38), Decode(38, 710, 12))
        End Function

        ''' <summary>
        ''' Decodes bytes 722 to 741, 20 long, once into slot 39.
        ''' </summary>
        Public Shared Function GetString39() As String
            Return If(DecodedStrings(39), Decode(39, 722, 20))
        End Function

        ''' <summary>
        ''' Decodes bytes 742 to 815, 74 long, once into slot 40.
        ''' </summary>
        Public Shared Function GetString40() As String
            Return If(DecodedStrings(40), Decode(40, 742, 74))
        End Function

        ''' <summary>
        ''' Decodes bytes 816 to 863, 48 long, once into slot 41.
        ''' </summary>
        Public Shared Function GetString41() As String
            Return If(DecodedStrings(41), Decode(41, 816, 48))
        End Function

        ''' <summary>
        ''' Decodes bytes 864 to 897, 34 long, once into slot 42.
        ''' </summary>
        Public Shared Function GetString42() As String
            Return If(DecodedStrings(42), Decode(42, 864, 34))
        End Function

        ''' <summary>
        ''' Decodes bytes 898 to 945, 48 long, once into slot 43.
        ''' </summary>
        Public Shared Function GetString43() As String
            Return If(DecodedStrings(43), Decode(43, 898, 48))
        End Function

        ''' <summary>
        ''' Decodes bytes 946 to 980, 35 long, once into slot 44.
        ''' </summary>
        Public Shared Function GetString44() As String
            Return If(DecodedStrings(44), Decode(44, 946, 35))
        End Function

        ''' <summary>
        ''' Decodes bytes 981 to 1022, 42 long, once into slot 45.
        ''' </summary>
        Public Shared Function GetString45() As String
            Return If(DecodedStrings(45), Decode(45, 981, 42))
        End Function

        ''' <summary>
        ''' Decodes bytes 1023 to 1050, 28 long, once into slot 46.
        ''' </summary>
        Public Shared Function GetString46() As String
            Return If(DecodedStrings(46), Decode(46, 1023, 28))
        End Function

        ''' <summary>
        ''' Decodes byte 1051 alone, once into slot 47.
        ''' </summary>
        Public Shared Function GetString47() As String
            Return If(DecodedStrings(47), Decode(47, 1051, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 1052 to 1085, 34 long, once into slot 48.
        ''' </summary>
        Public Shared Function GetString48() As String
            Return If(DecodedStrings(48), Decode(48, 1052, 34))
        End Function

        ''' <summary>
        ''' Decodes bytes 1086 to 1097, 12 long, once into slot 49.
        ''' </summary>
        Public Shared Function GetString49() As String
            Return If(DecodedStrings(49), Decode(49, 1086, 12))
        End Function

        ''' <summary>
        ''' Decodes bytes 1098 to 1110, 13 long, once into slot 50.
        ''' </summary>
        Public Shared Function GetString50() As String
            Return If(DecodedStrings(50), Decode(50, 1098, 13))
        End Function

        ''' <summary>
        ''' Decodes bytes 1111 to 1156, 46 long, once into slot 51.
        ''' </summary>
        Public Shared Function GetString51() As String
            Return If(DecodedStrings(51), Decode(51, 1111, 46))
        End Function

        ''' <summary>
        ''' Decodes bytes 1157 to 1189, 33 long, once into slot 52.
        ''' </summary>
        Public Shared Function GetString52() As String
            Return If(DecodedStrings(52), Decode(52, 1157, 33))
        End Function

        ''' <summary>
        ''' Decodes bytes 1190 to 1294, 105 long, once into slot 53.
        ''' </summary>
        Public Shared Function GetString53() As String
            Return If(DecodedStrings(53), Decode(53, 1190, 105))
        End Function

        ''' <summary>
        ''' Decodes bytes 1295 to 1381, 87 long, once into slot 54.
        ''' </summary>
        Public Shared Function GetString54() As String
            Return If(DecodedStrings(54), Decode(54, 1295, 87))
        End Function

        ''' <summary>
        ''' Decodes bytes 1382 to 1410, 29 long, once into slot 55.
        ''' </summary>
        Public Shared Function GetString55() As String
            Return If(DecodedStrings(55), Decode(55, 1382, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 1411 to 1460, 50 long, once into slot 56.
        ''' </summary>
        Public Shared Function GetString56() As String
            Return If(DecodedStrings(56), Decode(56, 1411, 50))
        End Function

        ''' <summary>
        ''' Decodes bytes 1461 to 1487, 27 long, once into slot 57.
        ''' </summary>
        Public Shared Function GetString57() As String
            Return If(DecodedStrings(57), Decode(57, 1461, 27))
        End Function

        ''' <summary>
        ''' Decodes bytes 1488 to 1492, 5 long, once into slot 58.
        ''' </summary>
        Public Shared Function GetString58() As String
            Return If(DecodedStrings(58), Decode(58, 1488, 5))
        End Function

        ''' <summary>
        ''' Decodes bytes 1493 to 1524, 32 long, once into slot 59.
        ''' </summary>
        Public Shared Function GetString59() As String
            Return If(DecodedStrings(59), Decode(59, 1493, 32))
        End Function

        ''' <summary>
        ''' Decodes bytes 1525 to 1556, 32 long, once into slot 60.
        ''' </summary>
        Public Shared Function GetString60() As String
            Return If(DecodedStrings(60), Decode(60, 1525, 32))
        End Function

        ''' <summary>
        ''' Decodes bytes 1557 to 1570, 14 long, once into slot 61.
        ''' </summary>
        Public Shared Function GetString61() As String
            Return If(DecodedStrings(61), Decode(61, 1557, 14))
        End Function

        ''' <summary>
        ''' Decodes byte 1571 alone, once into slot 62.
        ''' </summary>
        Public Shared Function GetString62() As String
            Return If(DecodedStrings(62), Decode(62, 1571, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 1572 to 1608, 37 long, once into slot 63.
        ''' </summary>
        Public Shared Function GetString63() As String
            Return If(DecodedStrings(63), Decode(63, 1572, 37))
        End Function

        ''' <summary>
        ''' Decodes bytes 1609 to 1622, 14 long, once into slot 64.
        ''' </summary>
        Public Shared Function GetString64() As String
            Return If(DecodedStrings(64), Decode(64, 1609, 14))
        End Function

        ''' <summary>
        ''' Decodes bytes 1623 to 1665, 43 long, once into slot 65.
        ''' </summary>
        Public Shared Function GetString65() As String
            Return If(DecodedStrings(65), Decode(65, 1623, 43))
        End Function

        ''' <summary>
        ''' Decodes bytes 1666 to 1670, 5 long, once into slot 66.
        ''' </summary>
        Public Shared Function GetString66() As String
            Return If(DecodedStrings(66), Decode(66, 1666, 5))
        End Function

        ''' <summary>
        ''' Decodes byte 1671 alone, once into slot 67.
        ''' </summary>
        Public Shared Function GetString67() As String
            Return If(DecodedStrings(67), Decode(67, 1671, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 1672 to 1673, 2 long, once into slot 68.
        ''' </summary>
        Public Shared Function GetString68() As String
            Return If(DecodedStrings(68), Decode(68, 1672, 2))
        End Function

        ''' <summary>
        ''' Decodes bytes 1674 to 1683, 10 long, once into slot 69.
        ''' </summary>
        Public Shared Function GetString69() As String
            Return If(DecodedStrings(69), Decode(69, 1674, 10))
        End Function

        ''' <summary>
        ''' Decodes byte 1684 alone, once into slot 70.
        ''' </summary>
        Public Shared Function GetString70() As String
            Return If(DecodedStrings(70), Decode(70, 1684, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 1685 to 1692, 8 long, once into slot 71.
        ''' </summary>
        Public Shared Function GetString71() As String
            Return If(DecodedStrings(71), Decode(71, 1685, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 1693 to 1697, 5 long, once into slot 72.
        ''' </summary>
        Public Shared Function GetString72() As String
            Return If(DecodedStrings(72), Decode(72, 1693, 5))
        End Function

        ''' <summary>
        ''' Decodes bytes 1698 to 1701, 4 long, once into slot 73.
        ''' </summary>
        Public Shared Function GetString73() As String
            Return If(DecodedStrings(73), Decode(73, 1698, 4))
        End Function

        ''' <summary>
        ''' Decodes bytes 1702 to 1711, 10 long, once into slot 74.
        ''' </summary>
        Public Shared Function GetString74() As String
            Return If(DecodedStrings(74), Decode(74, 1702, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 1712 to 1718, 7 long, once into slot 75.
        ''' </summary>
        Public Shared Function GetString75() As String
            Return If(DecodedStrings(75), Decode(75, 1712, 7))
        End Function

        ''' <summary>
        ''' Decodes bytes 1719 to 1722, 4 long, once into slot 76.
        ''' </summary>
        Public Shared Function GetString76() As String
            Return If(DecodedStrings(76), Decode(76, 1719, 4))
        End Function

        ''' <summary>
        ''' Decodes byte 1723 alone, once into slot 77.
        ''' </summary>
        Public Shared Function GetString77() As String
            Return If(DecodedStrings(77), Decode(77, 1723, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 1724 to 1733, 10 long, once into slot 78.
        ''' </summary>
        Public Shared Function GetString78() As String
            Return If(DecodedStrings(78), Decode(78, 1724, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 1734 to 1742, 9 long, once into slot 79.
        ''' </summary>
        Public Shared Function GetString79() As String
            Return If(DecodedStrings(79), Decode(79, 1734, 9))
        End Function

        ''' <summary>
        ''' Decodes bytes 1743 to 1801, 59 long, once into slot 80.
        ''' </summary>
        Public Shared Function GetString80() As String
            Return If(DecodedStrings(80), Decode(80, 1743, 59))
        End Function

        ''' <summary>
        ''' Decodes bytes 1802 to 1870, 69 long, once into slot 81.
        ''' </summary>
        Public Shared Function GetString81() As String
            Return If(DecodedStrings(81), Decode(81, 1802, 69))
        End Function

        ''' <summary>
        ''' Decodes bytes 1871 to 1913, 43 long, once into slot 82.
        ''' </summary>
        Public Shared Function GetString82() As String
            Return If(DecodedStrings(82), Decode(82, 1871, 43))
        End Function

        ''' <summary>
        ''' Decodes bytes 1914 to 1956, 43 long, once into slot 83.
        ''' </summary>
        Public Shared Function GetString83() As String
            Return If(DecodedStrings(83), Decode(83, 1914, 43))
        End Function

        ''' <summary>
        ''' Decodes bytes 1957 to 1996, 40 long, once into slot 84.
        ''' </summary>
        Public Shared Function GetString84() As String
            Return If(DecodedStrings(84), Decode(84, 1957, 40))
        End Function

        ''' <summary>
        ''' Decodes bytes 1997 to 2002, 6 long, once into slot 85.
        ''' </summary>
        Public Shared Function GetString85() As String
            Return If(DecodedStrings(85), Decode(85, 1997, 6))
        End Function

        ''' <summary>
        ''' Decodes bytes 2003 to 2013, 11 long, once into slot 86.
        ''' </summary>
        Public Shared Function GetString86() As String
            Return If(DecodedStrings(86), Decode(86, 2003, 11))
        End Function

        ''' <summary>
        ''' Decodes bytes 2014 to 2021, 8 long, once into slot 87.
        ''' </summary>
        Public Shared Function GetString87() As String
            Return If(DecodedStrings(87), Decode(87, 2014, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2022 to 2051, 30 long, once into slot 88.
        ''' </summary>
        Public Shared Function GetString88() As String
            Return If(DecodedStrings(88), Decode(88, 2022, 30))
        End Function

        ''' <summary>
        ''' Decodes bytes 2052 to 2055, 4 long, once into slot 89.
        ''' </summary>
        Public Shared Function GetString89() As String
            Return If(DecodedStrings(89), Decode(89, 2052, 4))
        End Function

        ''' <summary>
        ''' Decodes bytes 2056 to 2092, 37 long, once into slot 90.
        ''' </summary>
        Public Shared Function GetString90() As String
            Return If(DecodedStrings(90), Decode(90, 2056, 37))
        End Function

        ''' <summary>
        ''' Decodes bytes 2093 to 2120, 28 long, once into slot 91.
        ''' </summary>
        Public Shared Function GetString91() As String
            Return If(DecodedStrings(91), Decode(91, 2093, 28))
        End Function

        ''' <summary>
        ''' Decodes bytes 2121 to 2125, 5 long, once into slot 92.
        ''' </summary>
        Public Shared Function GetString92() As String
            Return If(DecodedStrings(92), Decode(92, 2121, 5))
        End Function

        ''' <summary>
        ''' Decodes bytes 2126 to 2135, 10 long, once into slot 93.
        ''' </summary>
        Public Shared Function GetString93() As String
            Return If(DecodedStrings(93), Decode(93, 2126, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 2136 to 2144, 9 long, once into slot 94.
        ''' </summary>
        Public Shared Function GetString94() As String
            Return If(DecodedStrings(94), Decode(94, 2136, 9))
        End Function

        ''' <summary>
        ''' Decodes bytes 2145 to 2148, 4 long, once into slot 95.
        ''' </summary>
        Public Shared Function GetString95() As String
            Return If(DecodedStrings(95), Decode(95, 2145, 4))
        End Function

        ''' <summary>
        ''' Decodes bytes 2149 to 2156, 8 long, once into slot 96.
        ''' </summary>
        Public Shared Function GetString96() As String
            Return If(DecodedStrings(96), Decode(96, 2149, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2157 to 2161, 5 long, once into slot 97.
        ''' </summary>
        Public Shared Function GetString97() As String
            Return If(DecodedStrings(97), Decode(97, 2157, 5))
        End Function

        ''' <summary>
        ''' Decodes bytes 2162 to 2169, 8 long, once into slot 98.
        ''' </summary>
        Public Shared Function GetString98() As String
            Return If(DecodedStrings(98), Decode(98, 2162, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2170 to 2174, 5 long, once into slot 99.
        ''' </summary>
        Public Shared Function GetString99() As String
            Return If(DecodedStrings(99), Decode(99, 2170, 5))
        End Function

        ''' <summary>
        ''' Decodes bytes 2175 to 2195, 21 long, once into slot 100.
        ''' </summary>
        Public Shared Function GetString100() As String
            Return If(DecodedStrings(100), Decode(100, 2175, 21))
        End Function

        ''' <summary>
        ''' Decodes bytes 2196 to 2205, 10 long, once into slot 101.
        ''' </summary>
        Public Shared Function GetString101() As String
            Return If(DecodedStrings(101), Decode(101, 2196, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 2206 to 2216, 11 long, once into slot 102.
        ''' </summary>
        Public Shared Function GetString102() As String
            Return If(DecodedStrings(102), Decode(102, 2206, 11))
        End Function

        ''' <summary>
        ''' Decodes bytes 2217 to 2228, 12 long, once into slot 103.
        ''' </summary>
        Public Shared Function GetString103() As String
            Return If(DecodedStrings(103), Decode(103, 2217, 12))
        End Function

        ''' <summary>
        ''' Decodes bytes 2229 to 2238, 10 long, once into slot 104.
        ''' </summary>
        Public Shared Function GetString104() As String
            Return If(DecodedStrings(104), Decode(104, 2229, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 2239 to 2250, 12 long, once into slot 105.
        ''' </summary>
        Public Shared Function GetString105() As String
            Return If(DecodedStrings(105), Decode(105, 2239, 12))
        End Function

        ''' <summary>
        ''' Decodes bytes 2251 to 2256, 6 long, once into slot 106.
        ''' </summary>
        Public Shared Function GetString106() As String
            Return If(DecodedStrings(106), Decode(106, 2251, 6))
        End Function

        ''' <summary>
        ''' Decodes bytes 2257 to 2265, 9 long, once into slot 107.
        ''' </summary>
        Public Shared Function GetString107() As String
            Return If(DecodedStrings(107), Decode(107, 2257, 9))
        End Function

        ''' <summary>
        ''' Decodes bytes 2266 to 2270, 5 long, once into slot 108.
        ''' </summary>
        Public Shared Function GetString108() As String
            Return If(DecodedStrings(108), Decode(108, 2266, 5))
        End Function

        ''' <summary>
        ''' Decodes bytes 2271 to 2277, 7 long, once into slot 109.
        ''' </summary>
        Public Shared Function GetString109() As String
            Return If(DecodedStrings(109), Decode(109, 2271, 7))
        End Function

        ''' <summary>
        ''' Decodes bytes 2278 to 2285, 8 long, once into slot 110.
        ''' </summary>
        Public Shared Function GetString110() As String
            Return If(DecodedStrings(110), Decode(110, 2278, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2286 to 2293, 8 long, once into slot 111.
        ''' </summary>
        Public Shared Function GetString111() As String
            Return If(DecodedStrings(111), Decode(111, 2286, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2294 to 2304, 11 long, once into slot 112.
        ''' </summary>
        Public Shared Function GetString112() As String
            Return If(DecodedStrings(112), Decode(112, 2294, 11))
        End Function

        ''' <summary>
        ''' Decodes bytes 2305 to 2312, 8 long, once into slot 113.
        ''' </summary>
        Public Shared Function GetString113() As String
            Return If(DecodedStrings(113), Decode(113, 2305, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2313 to 2324, 12 long, once into slot 114.
        ''' </summary>
        Public Shared Function GetString114() As String
            Return If(DecodedStrings(114), Decode(114, 2313, 12))
        End Function

        ''' <summary>
        ''' Decodes bytes 2325 to 2338, 14 long, once into slot 115.
        ''' </summary>
        Public Shared Function GetString115() As String
            Return If(DecodedStrings(115), Decode(115, 2325, 14))
        End Function

        ''' <summary>
        ''' Decodes byte 2339 alone, once into slot 116.
        ''' </summary>
        Public Shared Function GetString116() As String
            Return If(DecodedStrings(116), Decode(116, 2339, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 2340 to 2343, 4 long, once into slot 117.
        ''' </summary>
        Public Shared Function GetString117() As String
            Return If(DecodedStrings(117), Decode(117, 2340, 4))
        End Function

        ''' <summary>
        ''' Decodes bytes 2344 to 2351, 8 long, once into slot 118.
        ''' </summary>
        Public Shared Function GetString118() As String
            Return If(DecodedStrings(118), Decode(118, 2344, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2352 to 2382, 31 long, once into slot 119.
        ''' </summary>
        Public Shared Function GetString119() As String
            Return If(DecodedStrings(119), Decode(119, 2352, 31))
        End Function

        ''' <summary>
        ''' Decodes bytes 2383 to 2395, 13 long, once into slot 120.
        ''' </summary>
        Public Shared Function GetString120() As String
            Return If(DecodedStrings(120), Decode(120, 2383, 13))
        End Function

        ''' <summary>
        ''' Decodes bytes 2396 to 2419, 24 long, once into slot 121.
        ''' </summary>
        Public Shared Function GetString121() As String
            Return If(DecodedStrings(121), Decode(121, 2396, 24))
        End Function

        ''' <summary>
        ''' Decodes bytes 2420 to 2433, 14 long, once into slot 122.
        ''' </summary>
        Public Shared Function GetString122() As String
            Return If(DecodedStrings(122), Decode(122, 2420, 14))
        End Function

        ''' <summary>
        ''' Decodes bytes 2434 to 2465, 32 long, once into slot 123.
        ''' </summary>
        Public Shared Function GetString123() As String
            Return If(DecodedStrings(123), Decode(123, 2434, 32))
        End Function

        ''' <summary>
        ''' Decodes bytes 2466 to 2487, 22 long, once into slot 124.
        ''' </summary>
        Public Shared Function GetString124() As String
            Return If(DecodedStrings(124), Decode(124, 2466, 22))
        End Function

        ''' <summary>
        ''' Decodes bytes 2488 to 2490, 3 long, once into slot 125.
        ''' </summary>
        Public Shared Function GetString125() As String
            Return If(DecodedStrings(125), Decode(125, 2488, 3))
        End Function

        ''' <summary>
        ''' Decodes bytes 2491 to 2514, 24 long, once into slot 126.
        ''' </summary>
        Public Shared Function GetString126() As String
            Return If(DecodedStrings(126), Decode(126, 2491, 24))
        End Function

        ''' <summary>
        ''' Decodes bytes 2515 to 2524, 10 long, once into slot 127.
        ''' </summary>
        Public Shared Function GetString127() As String
            Return If(DecodedStrings(127), Decode(127, 2515, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 2525 to 2533, 9 long, once into slot 128.
        ''' </summary>
        Public Shared Function GetString128() As String
            Return If(DecodedStrings(128), Decode(128, 2525, 9))
        End Function

        ''' <summary>
        ''' Decodes bytes 2534 to 2555, 22 long, once into slot 129.
        ''' </summary>
        Public Shared Function GetString129() As String
            Return If(DecodedStrings(129), Decode(129, 2534, 22))
        End Function

        ''' <summary>
        ''' Decodes bytes 2556 to 2563, 8 long, once into slot 130.
        ''' </summary>
        Public Shared Function GetString130() As String
            Return If(DecodedStrings(130), Decode(130, 2556, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2564 to 2570, 7 long, once into slot 131.
        ''' </summary>
        Public Shared Function GetString131() As String
            Return If(DecodedStrings(131), Decode(131, 2564, 7))
        End Function

        ''' <summary>
        ''' Decodes bytes 2571 to 2575, 5 long, once into slot 132.
        ''' </summary>
        Public Shared Function GetString132() As String
            Return If(DecodedStrings(132), Decode(132, 2571, 5))
        End Function

        ''' <summary>
        ''' Decodes bytes 2576 to 2583, 8 long, once into slot 133.
        ''' </summary>
        Public Shared Function GetString133() As String
            Return If(DecodedStrings(133), Decode(133, 2576, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2584 to 2591, 8 long, once into slot 134.
        ''' </summary>
        Public Shared Function GetString134() As String
            Return If(DecodedStrings(134), Decode(134, 2584, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2592 to 2600, 9 long, once into slot 135.
        ''' </summary>
        Public Shared Function GetString135() As String
            Return If(DecodedStrings(135), Decode(135, 2592, 9))
        End Function

        ''' <summary>
        ''' Decodes bytes 2601 to 2604, 4 long, once into slot 136.
        ''' </summary>
        Public Shared Function GetString136() As String
            Return If(DecodedStrings(136), Decode(136, 2601, 4))
        End Function

        ''' <summary>
        ''' Decodes bytes 2605 to 2608, 4 long, once into slot 137.
        ''' </summary>
        Public Shared Function GetString137() As String
            Return If(DecodedStrings(137), Decode(137, 2605, 4))
        End Function

        ''' <summary>
        ''' Decodes bytes 2609 to 2616, 8 long, once into slot 138.
        ''' </summary>
        Public Shared Function GetString138() As String
            Return If(DecodedStrings(138), Decode(138, 2609, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2617 to 2624, 8 long, once into slot 139.
        ''' </summary>
        Public Shared Function GetString139() As String
            Return If(DecodedStrings(139), Decode(139, 2617, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2625 to 2630, 6 long, once into slot 140.
        ''' </summary>
        Public Shared Function GetString140() As String
            Return If(DecodedStrings(140), Decode(140, 2625, 6))
        End Function

        ''' <summary>
        ''' Decodes bytes 2631 to 2637, 7 long, once into slot 141.
        ''' </summary>
        Public Shared Function GetString141() As String
            Return If(DecodedStrings(141), Decode(141, 2631, 7))
        End Function

        ''' <summary>
        ''' Decodes bytes 2638 to 2653, 16 long, once into slot 142.
        ''' </summary>
        Public Shared Function GetString142() As String
            Return If(DecodedStrings(142), Decode(142, 2638, 16))
        End Function

        ''' <summary>
        ''' Decodes bytes 2654 to 2666, 13 long, once into slot 143.
        ''' </summary>
        Public Shared Function GetString143() As String
            Return If(DecodedStrings(143), Decode(143, 2654, 13))
        End Function

        ''' <summary>
        ''' Decodes bytes 2667 to 2669, 3 long, once into slot 144.
        ''' </summary>
        Public Shared Function GetString144() As String
            Return If(DecodedStrings(144), Decode(144, 2667, 3))
        End Function

        ''' <summary>
        ''' Decodes bytes 2670 to 2679, 10 long, once into slot 145.
        ''' </summary>
        Public Shared Function GetString145() As String
            Return If(DecodedStrings(145), Decode(145, 2670, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 2680 to 2685, 6 long, once into slot 146.
        ''' </summary>
        Public Shared Function GetString146() As String
            Return If(DecodedStrings(146), Decode(146, 2680, 6))
        End Function

        ''' <summary>
        ''' Decodes bytes 2686 to 2695, 10 long, once into slot 147.
        ''' </summary>
        Public Shared Function GetString147() As String
            Return If(DecodedStrings(147), Decode(147, 2686, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 2696 to 2703, 8 long, once into slot 148.
        ''' </summary>
        Public Shared Function GetString148() As String
            Return If(DecodedStrings(148), Decode(148, 2696, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 2704 to 2712, 9 long, once into slot 149.
        ''' </summary>
        Public Shared Function GetString149() As String
            Return If(DecodedStrings(149), Decode(149, 2704, 9))
        End Function

        ''' <summary>
        ''' Decodes bytes 2713 to 2716, 4 long, once into slot 150.
        ''' </summary>
        Public Shared Function GetString150() As String
            Return If(DecodedStrings(150), Decode(150, 2713, 4))
        End Function

        ''' <summary>
        ''' Decodes bytes 2717 to 2728, 12 long, once into slot 151.
        ''' </summary>
        Public Shared Function GetString151() As String
            Return If(DecodedStrings(151), Decode(151, 2717, 12))
        End Function

        ''' <summary>
        ''' Decodes bytes 2729 to 2737, 9 long, once into slot 152.
        ''' </summary>
        Public Shared Function GetString152() As String
            Return If(DecodedStrings(152), Decode(152, 2729, 9))
        End Function

        ''' <summary>
        ''' Decodes bytes 2738 to 2755, 18 long, once into slot 153.
        ''' </summary>
        Public Shared Function GetString153() As String
            Return If(DecodedStrings(153), Decode(153, 2738, 18))
        End Function

        ''' <summary>
        ''' Decodes bytes 2756 to 2787, 32 long, once into slot 154.
        ''' </summary>
        Public Shared Function GetString154() As String
            Return If(DecodedStrings(154), Decode(154, 2756, 32))
        End Function

        ''' <summary>
        ''' Decodes bytes 2788 to 2837, 50 long, once into slot 155.
        ''' </summary>
        Public Shared Function GetString155() As String
            Return If(DecodedStrings(155), Decode(155, 2788, 50))
        End Function

        ''' <summary>
        ''' Decodes bytes 2838 to 2883, 46 long, once into slot 156.
        ''' </summary>
        Public Shared Function GetString156() As String
            Return If(DecodedStrings(156), Decode(156, 2838, 46))
        End Function

        ''' <summary>
        ''' Decodes bytes 2884 to 2923, 40 long, once into slot 157.
        ''' </summary>
        Public Shared Function GetString157() As String
            Return If(DecodedStrings(157), Decode(157, 2884, 40))
        End Function

        ''' <summary>
        ''' Decodes bytes 2924 to 2937, 14 long, once into slot 158.
        ''' </summary>
        Public Shared Function GetString158() As String
            Return If(DecodedStrings(158), Decode(158, 2924, 14))
        End Function

        ''' <summary>
        ''' Decodes bytes 2938 to 2953, 16 long, once into slot 159.
        ''' </summary>
        Public Shared Function GetString159() As String
            Return If(DecodedStrings(159), Decode(159, 2938, 16))
        End Function

        ''' <summary>
        ''' Decodes bytes 2954 to 2970, 17 long, once into slot 160.
        ''' </summary>
        Public Shared Function GetString160() As String
            Return If(DecodedStrings(160), Decode(160, 2954, 17))
        End Function

        ''' <summary>
        ''' Decodes bytes 2971 to 3004, 34 long, once into slot 161.
        ''' </summary>
        Public Shared Function GetString161() As String
            Return If(DecodedStrings(161), Decode(161, 2971, 34))
        End Function

        ''' <summary>
        ''' Decodes bytes 3005 to 3081, 77 long, once into slot 162.
        ''' </summary>
        Public Shared Function GetString162() As String
            Return If(DecodedStrings(162), Decode(162, 3005, 77))
        End Function

        ''' <summary>
        ''' Decodes bytes 3082 to 3100, 19 long, once into slot 163.
        ''' </summary>
        Public Shared Function GetString163() As String
            Return If(DecodedStrings(163), Decode(163, 3082, 19))
        End Function

        ''' <summary>
        ''' Decodes byte 3101 alone, once into slot 164.
        ''' </summary>
        Public Shared Function GetString164() As String
            Return If(DecodedStrings(164), Decode(164, 3101, 1))
        End Function

        ''' <summary>
        ''' Decodes byte 3102 alone, once into slot 165.
        ''' </summary>
        Public Shared Function GetString165() As String
            Return If(DecodedStrings(165), Decode(165, 3102, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 3103 to 3141, 39 long, once into slot 166.
        ''' </summary>
        Public Shared Function GetString166() As String
            Return If(DecodedStrings(166), Decode(166, 3103, 39))
        End Function

        ''' <summary>
        ''' Decodes bytes 3142 to 3182, 41 long, once into slot 167.
        ''' </summary>
        Public Shared Function GetString167() As String
            Return If(DecodedStrings(167), Decode(167, 3142, 41))
        End Function

        ''' <summary>
        ''' Decodes bytes 3183 to 3272, 90 long, once into slot 168.
        ''' </summary>
        Public Shared Function GetString168() As String
            Return If(DecodedStrings(168), Decode(168, 3183, 90))
        End Function

        ''' <summary>
        ''' Decodes byte 3273 alone, once into slot 169.
        ''' </summary>
        Public Shared Function GetString169() As String
            Return If(DecodedStrings(169), Decode(169, 3273, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 3274 to 3281, 8 long, once into slot 170.
        ''' </summary>
        Public Shared Function GetString170() As String
            Return If(DecodedStrings(170), Decode(170, 3274, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 3282 to 3288, 7 long, once into slot 171.
        ''' </summary>
        Public Shared Function GetString171() As String
            Return If(DecodedStrings(171), Decode(171, 3282, 7))
        End Function

        ''' <summary>
        ''' Decodes bytes 3289 to 3306, 18 long, once into slot 172.
        ''' </summary>
        Public Shared Function GetString172() As String
            Return If(DecodedStrings(172), Decode(172, 3289, 18))
        End Function

        ''' <summary>
        ''' Decodes bytes 3307 to 3347, 41 long, once into slot 173.
        ''' </summary>
        Public Shared Function GetString173() As String
            Return If(DecodedStrings(173), Decode(173, 3307, 41))
        End Function

        ''' <summary>
        ''' Decodes bytes 3348 to 3422, 75 long, once into slot 174.
        ''' </summary>
        Public Shared Function GetString174() As String
            Return If(DecodedStrings(174), Decode(174, 3348, 75))
        End Function

        ''' <summary>
        ''' Decodes bytes 3423 to 3498, 76 long, once into slot 175.
        ''' </summary>
        Public Shared Function GetString175() As String
            Return If(DecodedStrings(175), Decode(175, 3423, 76))
        End Function

        ''' <summary>
        ''' Decodes bytes 3499 to 3515, 17 long, once into slot 176.
        ''' </summary>
        Public Shared Function GetString176() As String
            Return If(DecodedStrings(176), Decode(176, 3499, 17))
        End Function

        ''' <summary>
        ''' Decodes bytes 3516 to 3552, 37 long, once into slot 177.
        ''' </summary>
        Public Shared Function GetString177() As String
            Return If(DecodedStrings(177), Decode(177, 3516, 37))
        End Function

        ''' <summary>
        ''' Decodes bytes 3553 to 3694, 142 long, once into slot 178.
        ''' </summary>
        Public Shared Function GetString178() As String
            Return If(DecodedStrings(178), Decode(178, 3553, 142))
        End Function

        ''' <summary>
        ''' Decodes bytes 3695 to 3723, 29 long, once into slot 179.
        ''' </summary>
        Public Shared Function GetString179() As String
            Return If(DecodedStrings(179), Decode(179, 3695, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 3724 to 3752, 29 long, once into slot 180.
        ''' </summary>
        Public Shared Function GetString180() As String
            Return If(DecodedStrings(180), Decode(180, 3724, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 3753 to 3757, 5 long, once into slot 181.
        ''' </summary>
        Public Shared Function GetString181() As String
            Return If(DecodedStrings(181), Decode(181, 3753, 5))
        End Function

        ''' <summary>
        ''' Decodes bytes 3758 to 3768, 11 long, once into slot 182.
        ''' </summary>
        Public Shared Function GetString182() As String
            Return If(DecodedStrings(182), Decode(182, 3758, 11))
        End Function

        ''' <summary>
        ''' Decodes bytes 3769 to 3778, 10 long, once into slot 183.
        ''' </summary>
        Public Shared Function GetString183() As String
            Return If(DecodedStrings(183), Decode(183, 3769, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 3779 to 3786, 8 long, once into slot 184.
        ''' </summary>
        Public Shared Function GetString184() As String
            Return If(DecodedStrings(184), Decode(184, 3779, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 3787 to 3827, 41 long, once into slot 185.
        ''' </summary>
        Public Shared Function GetString185() As String
            Return If(DecodedStrings(185), Decode(185, 3787, 41))
        End Function

        ''' <summary>
        ''' Decodes bytes 3828 to 3835, 8 long, once into slot 186.
        ''' </summary>
        Public Shared Function GetString186() As String
            Return If(DecodedStrings(186), Decode(186, 3828, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 3836 to 3850, 15 long, once into slot 187.
        ''' </summary>
        Public Shared Function GetString187() As String
            Return If(DecodedStrings(187), Decode(187, 3836, 15))
        End Function

        ''' <summary>
        ''' Decodes bytes 3851 to 3863, 13 long, once into slot 188.
        ''' </summary>
        Public Shared Function GetString188() As String
            Return If(DecodedStrings(188), Decode(188, 3851, 13))
        End Function

        ''' <summary>
        ''' Decodes bytes 3864 to 3892, 29 long, once into slot 189.
        ''' </summary>
        Public Shared Function GetString189() As String
            Return If(DecodedStrings(189), Decode(189, 3864, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 3893 to 3903, 11 long, once into slot 190.
        ''' </summary>
        Public Shared Function GetString190() As String
            Return If(DecodedStrings(190), Decode(190, 3893, 11))
        End Function

        ''' <summary>
        ''' Decodes bytes 3904 to 3911, 8 long, once into slot 191.
        ''' </summary>
        Public Shared Function GetString191() As String
            Return If(DecodedStrings(191), Decode(191, 3904, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 3912 to 3928, 17 long, once into slot 192.
        ''' </summary>
        Public Shared Function GetString192() As String
            Return If(DecodedStrings(192), Decode(192, 3912, 17))
        End Function

        ''' <summary>
        ''' Decodes bytes 3929 to 3938, 10 long, once into slot 193.
        ''' </summary>
        Public Shared Function GetString193() As String
            Return If(DecodedStrings(193), Decode(193, 3929, 10))
        End Function

        ''' <summary>
        ''' Decodes bytes 3939 to 3997, 59 long, once into slot 194.
        ''' </summary>
        Public Shared Function GetString194() As String
            Return If(DecodedStrings(194), Decode(194, 3939, 59))
        End Function

        ''' <summary>
        ''' Decodes bytes 3998 to 4011, 14 long, once into slot 195.
        ''' </summary>
        Public Shared Function GetString195() As String
            Return If(DecodedStrings(195), Decode(195, 3998, 14))
        End Function

        ''' <summary>
        ''' Decodes bytes 4012 to 4045, 34 long, once into slot 196.
        ''' </summary>
        Public Shared Function GetString196() As String
            Return If(DecodedStrings(196), Decode(196, 4012, 34))
        End Function

        ''' <summary>
        ''' Decodes bytes 4046 to 4085, 40 long, once into slot 197.
        ''' </summary>
        Public Shared Function GetString197() As String
            Return If(DecodedStrings(197), Decode(197, 4046, 40))
        End Function

        ''' <summary>
        ''' Decodes byte 4086 alone, once into slot 198.
        ''' </summary>
        Public Shared Function GetString198() As String
            Return If(DecodedStrings(198), Decode(198, 4086, 1))
        End Function

        ''' <summary>
        ''' Decodes byte 4087 alone, once into slot 199.
        ''' </summary>
        Public Shared Function GetString199() As String
            Return If(DecodedStrings(199), Decode(199, 4087, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 4088 to 4124, 37 long, once into slot 200.
        ''' </summary>
        Public Shared Function GetString200() As String
            Return If(DecodedStrings(200), Decode(200, 4088, 37))
        End Function

        ''' <summary>
        ''' Decodes bytes 4125 to 4166, 42 long, once into slot 201.
        ''' </summary>
        Public Shared Function GetString201() As String
            Return If(DecodedStrings(201), Decode(201, 4125, 42))
        End Function

        ''' <summary>
        ''' Decodes bytes 4167 to 4206, 40 long, once into slot 202.
        ''' </summary>
        Public Shared Function GetString202() As String
            Return If(DecodedStrings(202), Decode(202, 4167, 40))
        End Function

        ''' <summary>
        ''' Decodes bytes 4207 to 4231, 25 long, once into slot 203.
        ''' </summary>
        Public Shared Function GetString203() As String
            Return If(DecodedStrings(203), Decode(203, 4207, 25))
        End Function

        ''' <summary>
        ''' Decodes bytes 4232 to 4271, 40 long, once into slot 204.
        ''' </summary>
        Public Shared Function GetString204() As String
            Return If(DecodedStrings(204), Decode(204, 4232, 40))
        End Function

        ''' <summary>
        ''' Decodes bytes 4272 to 4388, 117 long, once into slot 205.
        ''' </summary>
        Public Shared Function GetString205() As String
            Return If(DecodedStrings(205), Decode(205, 4272, 117))
        End Function

        ''' <summary>
        ''' Decodes bytes 4389 to 4475, 87 long, once into slot 206.
        ''' </summary>
        Public Shared Function GetString206() As String
            Return If(DecodedStrings(206), Decode(206, 4389, 87))
        End Function

        ''' <summary>
        ''' Decodes bytes 4476 to 4504, 29 long, once into slot 207.
        ''' </summary>
        Public Shared Function GetString207() As String
            Return If(DecodedStrings(207), Decode(207, 4476, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 4505 to 4608, 104 long, once into slot 208.
        ''' </summary>
        Public Shared Function GetString208() As String
            Return If(DecodedStrings(208), Decode(208, 4505, 104))
        End Function

        ''' <summary>
        ''' Decodes bytes 4609 to 4658, 50 long, once into slot 209.
        ''' </summary>
        Public Shared Function GetString209() As String
            Return If(DecodedStrings(209), Decode(209, 4609, 50))
        End Function

        ''' <summary>
        ''' Decodes bytes 4659 to 4712, 54 long, once into slot 210.
        ''' </summary>
        Public Shared Function GetString210() As String
            Return If(DecodedStrings(210), Decode(210, 4659, 54))
        End Function

        ''' <summary>
        ''' Decodes bytes 4713 to 4752, 40 long, once into slot 211.
        ''' </summary>
        Public Shared Function GetString211() As String
            Return If(DecodedStrings(211), Decode(211, 4713, 40))
        End Function

        ''' <summary>
        ''' Decodes bytes 4753 to 4774, 22 long, once into slot 212.
        ''' </summary>
        Public Shared Function GetString212() As String
            Return If(DecodedStrings(212), Decode(212, 4753, 22))
        End Function

        ''' <summary>
        ''' Decodes bytes 4775 to 4802, 28 long, once into slot 213.
        ''' </summary>
        Public Shared Function GetString213() As String
            Return If(DecodedStrings(213), Decode(213, 4775, 28))
        End Function

        ''' <summary>
        ''' Decodes byte 4803 alone, once into slot 214.
        ''' </summary>
        Public Shared Function GetString214() As String
            Return If(DecodedStrings(214), Decode(214, 4803, 1))
        End Function

        ''' <summary>
        ''' Decodes bytes 4804 to 4810, 7 long, once into slot 215.
        ''' </summary>
        Public Shared Function GetString215() As String
            Return If(DecodedStrings(215), Decode(215, 4804, 7))
        End Function

        ''' <summary>
        ''' Decodes bytes 4811 to 4834, 24 long, once into slot 216.
        ''' </summary>
        Public Shared Function GetString216() As String
            Return If(DecodedStrings(216), Decode(216, 4811, 24))
        End Function

        ''' <summary>
        ''' Decodes bytes 4835 to 4867, 33 long, once into slot 217.
        ''' </summary>
        Public Shared Function GetString217() As String
            Return If(DecodedStrings(217), Decode(217, 4835, 33))
        End Function

        ''' <summary>
        ''' Decodes bytes 4868 to 4906, 39 long, once into slot 218.
        ''' </summary>
        Public Shared Function GetString218() As String
            Return If(DecodedStrings(218), Decode(218, 4868, 39))
        End Function

        ''' <summary>
        ''' Decodes bytes 4907 to 4948, 42 long, once into slot 219.
        ''' </summary>
        Public Shared Function GetString219() As String
            Return If(DecodedStrings(219), Decode(219, 4907, 42))
        End Function

        ''' <summary>
        ''' Decodes bytes 4949 to 4995, 47 long, once into slot 220.
        ''' </summary>
        Public Shared Function GetString220() As String
            Return If(DecodedStrings(220), Decode(220, 4949, 47))
        End Function

        ''' <summary>
        ''' Decodes bytes 4996 to 5040, 45 long, once into slot 221.
        ''' </summary>
        Public Shared Function GetString221() As String
            Return If(DecodedStrings(221), Decode(221, 4996, 45))
        End Function

        ''' <summary>
        ''' Decodes bytes 5041 to 5078, 38 long, once into slot 222.
        ''' </summary>
        Public Shared Function GetString222() As String
            Return If(DecodedStrings(222), Decode(222, 5041, 38))
        End Function

        ''' <summary>
        ''' Decodes bytes 5079 to 5123, 45 long, once into slot 223.
        ''' </summary>
        Public Shared Function GetString223() As String
            Return If(DecodedStrings(223), Decode(223, 5079, 45))
        End Function

        ''' <summary>
        ''' Decodes bytes 5124 to 5210, 87 long, once into slot 224.
        ''' </summary>
        Public Shared Function GetString224() As String
            Return If(DecodedStrings(224), Decode(224, 5124, 87))
        End Function

        ''' <summary>
        ''' Decodes bytes 5211 to 5239, 29 long, once into slot 225.
        ''' </summary>
        Public Shared Function GetString225() As String
            Return If(DecodedStrings(225), Decode(225, 5211, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 5240 to 5247, 8 long, once into slot 226.
        ''' </summary>
        Public Shared Function GetString226() As String
            Return If(DecodedStrings(226), Decode(226, 5240, 8))
        End Function

        ''' <summary>
        ''' Decodes bytes 5248 to 5482, 235 long, the longest range in the table, once into slot
        ''' 227.
        ''' </summary>
        Public Shared Function GetString227() As String
            Return If(DecodedStrings(227), Decode(227, 5248, 235))
        End Function

        ''' <summary>
        ''' Decodes bytes 5483 to 5522, 40 long, once into slot 228.
        ''' </summary>
        Public Shared Function GetString228() As String
            Return If(DecodedStrings(228), Decode(228, 5483, 40))
        End Function

        ''' <summary>
        ''' Decodes bytes 5523 to 5557, 35 long, once into slot 229.
        ''' </summary>
        Public Shared Function GetString229() As String
            Return If(DecodedStrings(229), Decode(229, 5523, 35))
        End Function

        ''' <summary>
        ''' Decodes bytes 5558 to 5603, 46 long, once into slot 230.
        ''' </summary>
        Public Shared Function GetString230() As String
            Return If(DecodedStrings(230), Decode(230, 5558, 46))
        End Function

        ''' <summary>
        ''' Decodes bytes 5604 to 5647, 44 long, once into slot 231.
        ''' </summary>
        Public Shared Function GetString231() As String
            Return If(DecodedStrings(231), Decode(231, 5604, 44))
        End Function

        ''' <summary>
        ''' Decodes bytes 5648 to 5662, 15 long, once into slot 232.
        ''' </summary>
        Public Shared Function GetString232() As String
            Return If(DecodedStrings(232), Decode(232, 5648, 15))
        End Function

        ''' <summary>
        ''' Decodes bytes 5663 to 5677, 15 long, once into slot 233.
        ''' </summary>
        Public Shared Function GetString233() As String
            Return If(DecodedStrings(233), Decode(233, 5663, 15))
        End Function

        ''' <summary>
        ''' Decodes bytes 5678 to 5692, 15 long, once into slot 234.
        ''' </summary>
        Public Shared Function GetString234() As String
            Return If(DecodedStrings(234), Decode(234, 5678, 15))
        End Function

        ''' <summary>
        ''' Decodes bytes 5693 to 5707, 15 long, once into slot 235.
        ''' </summary>
        Public Shared Function GetString235() As String
            Return If(DecodedStrings(235), Decode(235, 5693, 15))
        End Function

        ''' <summary>
        ''' Decodes bytes 5708 to 5757, 50 long, once into slot 236.
        ''' </summary>
        Public Shared Function GetString236() As String
            Return If(DecodedStrings(236), Decode(236, 5708, 50))
        End Function

        ''' <summary>
        ''' Decodes bytes 5758 to 5780, 23 long, once into slot 237.
        ''' </summary>
        Public Shared Function GetString237() As String
            Return If(DecodedStrings(237), Decode(237, 5758, 23))
        End Function

        ''' <summary>
        ''' Decodes bytes 5781 to 5806, 26 long, once into slot 238.
        ''' </summary>
        Public Shared Function GetString238() As String
            Return If(DecodedStrings(238), Decode(238, 5781, 26))
        End Function

        ''' <summary>
        ''' Decodes bytes 5807 to 5835, 29 long, once into slot 239.
        ''' </summary>
        Public Shared Function GetString239() As String
            Return If(DecodedStrings(239), Decode(239, 5807, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 5836 to 5865, 30 long, once into slot 240.
        ''' </summary>
        Public Shared Function GetString240() As String
            Return If(DecodedStrings(240), Decode(240, 5836, 30))
        End Function

        ''' <summary>
        ''' Decodes bytes 5866 to 5894, 29 long, once into slot 241.
        ''' </summary>
        Public Shared Function GetString241() As String
            Return If(DecodedStrings(241), Decode(241, 5866, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 5895 to 5917, 23 long, once into slot 242.
        ''' </summary>
        Public Shared Function GetString242() As String
            Return If(DecodedStrings(242), Decode(242, 5895, 23))
        End Function

        ''' <summary>
        ''' Decodes bytes 5918 to 5946, 29 long, once into slot 243.
        ''' </summary>
        Public Shared Function GetString243() As String
            Return If(DecodedStrings(243), Decode(243, 5918, 29))
        End Function

        ''' <summary>
        ''' Decodes bytes 5947 to 5962, 16 long, once into slot 244.
        ''' </summary>
        Public Shared Function GetString244() As String
            Return If(DecodedStrings(244), Decode(244, 5947, 16))
        End Function

        ''' <summary>
        ''' Decodes bytes 5963 to 5980, 18 long, once into slot 245.
        ''' </summary>
        Public Shared Function GetString245() As String
            Return If(DecodedStrings(245), Decode(245, 5963, 18))
        End Function

        ''' <summary>
        ''' Decodes bytes 5981 to 6013, 33 long, once into slot 246.
        ''' </summary>
        Public Shared Function GetString246() As String
            Return If(DecodedStrings(246), Decode(246, 5981, 33))
        End Function

        ''' <summary>
        ''' Decodes bytes 6014 to 6066, 53 long, once into slot 247.
        ''' </summary>
        Public Shared Function GetString247() As String
            Return If(DecodedStrings(247), Decode(247, 6014, 53))
        End Function

        ''' <summary>
        ''' The last entry: bytes 6067 to 6104, 38 long, into slot 248. Its end at 6105 is the total
        ''' length that every range together covers.
        ''' </summary>
        Public Shared Function GetString248() As String
            Return If(DecodedStrings(248), Decode(248, 6067, 38))
        End Function

        ''' <summary>
        ''' Runs once, before the first use of any shared member, so the bytes are transformed
        ''' before any getter or direct field access reads them.
        ''' </summary>
        Shared Sub New()
            ' New String(248) gives 249 slots, 0 to 248, one per getter. A new getter needs this
            ' bound raised to keep its index in range.
            DecodedStrings = New String(248) {}
            ' The last getter reads through byte 6104, so this array must hold at least 6105
            ' bytes, or GetString248 throws.
            EncodedData = New Byte() {229, 233, 250, 224, 248, 230, 237, 131, 231, 219, 212, 196, 200, 195, 215, 139, 246, 210, 214, 210, 219, 219, 239, 216, _
                192, 197, 213, 195, 197, 249, 219, 149, 236, 226, 237, 229, 234, 252, 172, 250, 231, 241, 229, 161, 225, 238, 242, 224, _
                244, 187, 254, 246, 236, 191, 232, 245, 247, 179, 254, 244, 225, 183, 224, 244, 136, 135, 141, 199, 173, 189, 169, 172, _
                182, 166, 192, 181, 167, 165, 168, 160, 218, 211, 212, 217, 189, 179, 169, 174, 166, 182, 162, 180, 178, 215, 183, 186, _
                132, 152, 156, 155, 143, 134, 130, 153, 226, 147, 139, 158, 230, 151, 150, 140, 151, 154, 138, 128, 254, 148, 153, 132, _
                242, 251, 249, 146, 185, 162, 184, 177, 10, 69, 71, 93, 14, 76, 68, 76, 76, 68, 69, 1, 82, 79, 65, 5, _
                78, 90, 90, 85, 91, 31, 79, 73, 64, 70, 83, 69, 67, 69, 81, 15, 42, 72, 103, 124, 98, 107, 44, 99, _
                109, 119, 32, 101, 116, 104, 116, 37, 110, 115, 125, 57, 106, 126, 126, 113, 119, 41, 48, 80, 90, 67, 81, 71, _
                74, 63, 41, 43, 34, 42, 76, 77, 35, 39, 36, 65, 2, 6, 16, 4, 84, 8, 9, 21, 29, 19, 21, 24, _
                28, 7, 29, 8, 5, 6, 24, 26, 56, 42, 43, 37, 43, 97, 55, 51, 60, 62, 36, 35, 41, 6, 100, 49, _
                40, 58, 54, 42, 63, 60, 40, 52, 61, 61, 112, 56, 37, 119, 53, 57, 216, 206, 201, 205, 215, 143, 195, 221, _
                199, 205, 142, 226, 201, 210, 200, 193, 154, 213, 215, 205, 158, 221, 217, 218, 219, 221, 144, 197, 222, 210, 148, 193, _
                248, 234, 230, 250, 239, 236, 248, 228, 237, 237, 174, 207, 233, 167, 240, 247, 251, 245, 235, 248, 253, 235, 245, 242, _
                252, 179, 249, 226, 182, 248, 228, 240, 132, 197, 171, 134, 155, 131, 136, 205, 140, 140, 148, 193, 148, 136, 136, 137, _
                218, 153, 153, 154, 149, 223, 136, 149, 151, 211, 132, 131, 151, 153, 135, 148, 169, 191, 161, 166, 160, 225, 143, 162, _
                183, 175, 164, 225, 168, 168, 176, 229, 185, 180, 181, 180, 183, 171, 252, 169, 186, 182, 240, 165, 164, 182, 186, 166, _
                75, 72, 92, 64, 65, 65, 2, 117, 111, 111, 0, 83, 67, 70, 64, 64, 72, 72, 24, 88, 76, 90, 28, 82, _
                92, 95, 73, 17, 87, 65, 85, 92, 102, 106, 106, 101, 107, 47, 99, 99, 34, 80, 81, 77, 38, 84, 97, 119, _
                108, 126, 106, 55, 93, 112, 105, 113, 118, 51, 126, 126, 98, 55, 102, 112, 11, 15, 72, 29, 6, 10, 76, 53, _
                47, 47, 64, 19, 3, 20, 17, 9, 14, 85, 59, 22, 11, 19, 24, 93, 28, 28, 4, 81, 4, 2, 26, 85, _
                62, 35, 45, 105, 61, 59, 45, 57, 39, 46, 37, 47, 50, 125, 100, 62, 106, 38, 27, 54, 43, 51, 56, 125, _
                60, 60, 36, 113, 36, 34, 58, 117, 222, 195, 205, 137, 221, 219, 205, 217, 199, 206, 197, 207, 210, 212, 158, 133, _
                193, 139, 197, 246, 242, 250, 156, 249, 240, 147, 211, 222, 216, 217, 209, 214, 254, 226, 231, 231, 253, 175, 237, 255, _
                231, 163, 238, 238, 242, 167, 247, 240, 234, 235, 247, 235, 234, 250, 248, 179, 198, 251, 245, 177, 229, 227, 251, 231, _
                143, 143, 200, 153, 156, 128, 143, 136, 134, 150, 146, 132, 198, 131, 139, 128, 137, 219, 150, 150, 138, 223, 153, 133, _
                155, 128, 132, 223, 181, 152, 129, 153, 174, 235, 166, 166, 186, 239, 188, 191, 167, 179, 161, 179, 163, 231, 176, 173, _
                191, 251, 171, 173, 177, 173, 185, 185, 242, 163, 162, 190, 181, 178, 176, 160, 88, 78, 6, 106, 65, 90, 64, 73, _
                2, 77, 79, 85, 6, 68, 86, 64, 91, 79, 93, 25, 74, 87, 89, 29, 81, 92, 93, 92, 87, 89, 80, 27, _
                73, 100, 125, 101, 106, 47, 98, 98, 118, 35, 114, 116, 104, 39, 112, 109, 127, 59, 105, 108, 123, 109, 101, 51, _
                71, 125, 123, 127, 121, 96, 122, 53, 15, 25, 26, 6, 28, 65, 63, 28, 14, 38, 24, 2, 3, 23, 16, 12, _
                21, 21, 10, 28, 24, 26, 14, 24, 28, 16, 21, 81, 21, 24, 26, 6, 62, 57, 41, 32, 32, 59, 24, 37, _
                39, 99, 50, 36, 37, 40, 54, 33, 122, 56, 57, 55, 48, 48, 40, 125, 48, 54, 112, 53, 51, 59, 49, 33, _
                207, 207, 136, 198, 220, 143, 207, 197, 195, 205, 199, 196, 194, 135, 198, 192, 217, 218, 205, 202, 219, 159, 211, 201, _
                218, 214, 194, 145, 196, 210, 215, 218, 248, 239, 251, 169, 252, 234, 234, 232, 240, 163, 244, 238, 166, 238, 240, 171, _
                243, 245, 235, 252, 236, 235, 188, 238, 230, 242, 228, 244, 251, 242, 250, 225, 202, 136, 135, 135, 136, 131, 133, 142, _
                150, 134, 132, 193, 145, 142, 144, 141, 218, 143, 144, 156, 222, 153, 147, 143, 151, 154, 151, 159, 214, 156, 145, 140, _
                158, 163, 173, 233, 188, 170, 160, 172, 182, 166, 164, 225, 180, 162, 167, 170, 168, 191, 248, 189, 177, 186, 175, 253, _
                188, 188, 164, 241, 179, 175, 189, 166, 94, 5, 93, 89, 74, 78, 88, 72, 2, 80, 84, 64, 82, 66, 73, 64, _
                84, 79, 24, 90, 81, 81, 90, 81, 91, 80, 68, 84, 82, 23, 67, 92, 126, 99, 40, 125, 102, 106, 44, 107, _
                109, 113, 101, 104, 97, 105, 36, 110, 127, 98, 89, 57, 104, 126, 112, 104, 119, 51, 121, 98, 54, 99, 123, 122, _
                74, 7, 7, 7, 9, 79, 10, 2, 16, 67, 9, 21, 21, 71, 7, 10, 22, 14, 21, 23, 80, 62, 92, 15, _
                23, 16, 31, 3, 18, 87, 3, 28, 62, 35, 104, 61, 38, 42, 108, 62, 35, 46, 37, 97, 45, 34, 61, 101, _
                59, 55, 42, 60, 63, 59, 37, 125, 55, 43, 57, 34, 34, 36, 122, 20, 138, 217, 205, 216, 219, 198, 222, 200, _
                198, 131, 214, 192, 202, 210, 193, 133, 211, 200, 152, 212, 215, 204, 207, 212, 220, 212, 158, 187, 245, 216, 193, 217, _
                238, 171, 230, 230, 250, 175, 239, 255, 231, 226, 244, 228, 166, 243, 236, 224, 186, 255, 249, 237, 255, 191, 253, 249, _
                243, 227, 228, 244, 228, 185, 230, 240, 158, 158, 154, 135, 177, 153, 141, 129, 151, 134, 179, 152, 149, 147, 129, 136, _
                212, 168, 140, 139, 151, 145, 155, 190, 157, 134, 156, 149, 214, 153, 155, 129, 234, 184, 173, 189, 238, 187, 164, 168, _
                226, 176, 180, 174, 180, 162, 160, 229, 170, 169, 183, 186, 187, 187, 169, 175, 183, 243, 160, 176, 164, 182, 185, 176, _
                94, 78, 90, 90, 0, 108, 67, 88, 78, 71, 0, 79, 73, 83, 4, 73, 85, 90, 92, 25, 74, 87, 89, 29, _
                70, 82, 82, 93, 83, 23, 79, 5, 119, 49, 40, 114, 60, 114, 95, 72, 78, 70, 67, 85, 38, 100, 42, 70, _
                85, 87, 77, 84, 80, 64, 82, 92, 95, 86, 48, 80, 69, 55, 87, 90, 38, 62, 37, 39, 49, 33, 45, 32, _
                39, 79, 64, 2, 72, 36, 43, 41, 47, 54, 54, 38, 61, 48, 49, 48, 55, 61, 36, 81, 55, 36, 84, 49, _
                15, 24, 11, 27, 7, 31, 96, 109, 101, 14, 19, 30, 2, 34, 55, 38, 40, 50, 40, 45, 55, 48, 50, 122, _
                114, 18, 3, 113, 6, 5, 27, 5, 239, 249, 252, 240, 241, 225, 237, 224, 231, 131, 230, 243, 233, 234, 132, 204, _
                212, 221, 215, 203, 211, 222, 200, 212, 221, 221, 239, 194, 213, 223, 209, 216, 235, 165, 203, 198, 194, 218, 193, 195, _
                209, 163, 227, 161, 209, 207, 193, 215, 223, 187, 251, 183, 202, 222, 222, 209, 215, 204, 195, 210, 222, 210, 217, 212, _
                202, 214, 200, 173, 175, 187, 173, 175, 163, 176, 165, 201, 207, 199, 165, 171, 190, 219, 155, 215, 170, 190, 190, 177, _
                183, 172, 190, 176, 187, 178, 212, 200, 234, 236, 179, 249, 179, 232, 236, 140, 140, 135, 224, 230, 139, 148, 155, 129, _
                191, 168, 187, 171, 183, 175, 168, 180, 189, 189, 247, 241, 235, 247, 243, 174, 26, 86, 15, 106, 65, 90, 64, 73, _
                2, 77, 79, 85, 6, 85, 65, 68, 94, 27, 76, 81, 91, 31, 89, 69, 70, 86, 94, 85, 83, 83, 20, 69, _
                120, 100, 120, 108, 124, 123, 101, 104, 113, 35, 111, 103, 38, 124, 52, 120, 32, 59, 99, 40, 99, 75, 116, 120, _
                50, 64, 65, 93, 54, 100, 96, 116, 30, 14, 5, 12, 0, 27, 76, 4, 17, 67, 5, 12, 22, 19, 29, 75, _
                46, 26, 26, 21, 27, 60, 19, 8, 30, 23, 80, 31, 25, 3, 84, 25, 37, 42, 44, 105, 58, 39, 41, 109, _
                54, 34, 34, 45, 35, 103, 55, 38, 50, 62, 53, 56, 112, 28, 51, 40, 62, 55, 112, 63, 57, 35, 116, 39, _
                223, 197, 136, 221, 198, 202, 140, 220, 215, 198, 210, 216, 134, 220, 148, 216, 128, 155, 195, 136, 195, 227, 199, 195, _
                233, 239, 195, 237, 229, 234, 158, 138, 244, 215, 245, 245, 205, 224, 249, 225, 230, 163, 238, 238, 242, 167, 246, 224, _
                251, 255, 184, 237, 246, 250, 188, 244, 252, 255, 249, 255, 243, 183, 228, 244, 152, 138, 133, 140, 154, 138, 158, 158, _
                204, 191, 155, 159, 189, 185, 159, 152, 132, 135, 165, 210, 128, 163, 129, 190, 157, 134, 156, 149, 214, 153, 155, 129, _
                234, 191, 186, 168, 160, 188, 160, 172, 182, 166, 224, 181, 174, 162, 228, 169, 179, 181, 179, 188, 186, 255, 191, 178, _
                188, 189, 181, 178, 162, 190, 187, 187, 89, 5, 25, 9, 19, 15, 28, 118, 127, 15, 111, 115, 98, 98, 118, 5, _
                120, 98, 24, 98, 99, 80, 78, 89, 87, 65, 16, 83, 79, 23, 80, 80, 121, 104, 40, 104, 125, 108, 67, 127, _
                102, 102, 114, 71, 111, 98, 104, 97, 73, 94, 84, 92, 93, 75, 60, 61, 83, 64, 48, 61, 70, 118, 115, 112, _
                14, 58, 29, 12, 28, 22, 62, 2, 21, 45, 21, 12, 4, 2, 22, 54, 63, 55, 61, 58, 42, 95, 7, 78, _
                15, 93, 90, 93, 86, 37, 59, 34, 21, 5, 29, 4, 12, 10, 30, 101, 107, 99, 15, 23, 3, 21, 100, 109, _
                33, 107, 37, 112, 126, 30, 15, 125, 41, 98, 45, 113, 16, 5, 27, 24, 138, 131, 211, 155, 211, 134, 140, 214, _
                145, 222, 243, 228, 234, 226, 231, 241, 154, 192, 136, 196, 158, 249, 238, 242, 255, 147, 152, 202, 135, 202, 157, 149, _
                241, 185, 245, 169, 217, 199, 201, 223, 199, 163, 251, 178, 251, 167, 186, 165, 225, 175, 229, 185, 223, 209, 216, 189, _
                233, 160, 237, 177, 170, 170, 180, 238, 223, 150, 200, 166, 188, 171, 169, 191, 194, 161, 185, 193, 157, 212, 153, 177, _
                146, 158, 216, 138, 138, 144, 142, 152, 150, 211, 128, 131, 153, 148, 145, 145, 191, 185, 173, 233, 173, 160, 185, 161, _
                166, 227, 174, 174, 178, 231, 166, 160, 250, 171, 170, 188, 174, 190, 174, 184, 182, 253, 132, 185, 179, 247, 167, 161, _
                69, 89, 77, 77, 14, 95, 94, 66, 65, 70, 68, 84, 84, 66, 4, 70, 85, 78, 84, 93, 30, 81, 83, 73, _
                18, 81, 85, 17, 70, 69, 81, 69, 107, 121, 109, 109, 32, 91, 100, 104, 34, 112, 116, 110, 116, 98, 96, 37, _
                106, 105, 119, 122, 123, 123, 105, 111, 119, 51, 98, 116, 102, 120, 102, 97, 15, 15, 72, 8, 78, 9, 13, 4, _
                14, 22, 18, 4, 72, 20, 1, 23, 12, 30, 10, 29, 31, 11, 29, 93, 1, 28, 5, 3, 21, 18, 16, 20, _
                62, 42, 42, 40, 61, 42, 15, 34, 55, 47, 36, 97, 40, 40, 48, 101, 53, 43, 61, 55, 126, 43, 52, 56, _
                114, 48, 63, 63, 56, 50, 55, 33, 195, 196, 198, 135, 192, 192, 216, 200, 241, 230, 236, 228, 229, 243, 132, 230, _
                245, 238, 246, 237, 150, 149, 149, 157, 244, 225, 255, 252, 150, 159, 207, 133, 247, 162, 168, 202, 225, 250, 226, 249, _
                211, 246, 229, 243, 255, 196, 235, 240, 246, 255, 184, 247, 241, 235, 188, 254, 253, 230, 254, 229, 182, 227, 252, 240, _
                202, 153, 141, 138, 129, 157, 136, 158, 204, 177, 143, 150, 175, 131, 171, 135, 144, 158, 155, 141, 176, 158, 145, 152, _
                166, 146, 146, 157, 147, 185, 149, 152, 175, 133, 169, 164, 171, 159, 190, 162, 178, 166, 178, 181, 191, 145, 165, 169, _
                175, 190, 151, 181, 186, 137, 189, 177, 167, 182, 153, 162, 157, 178, 173, 172, 83, 82, 81, 4, 99, 98, 1, 73, _
                70, 4, 116, 6, 110, 111, 30, 72, 87, 1, 75, 74, 125, 80, 80, 72, 95, 93, 126, 80, 91, 82, 112, 80, _
                108, 106, 125, 101, 122, 91, 117, 125, 103, 71, 101, 103, 103, 114, 104, 113, 76, 122, 116, 108, 123, 86, 111, 84, _
                118, 118, 126, 101, 127, 99, 109, 92, 25, 40, 9, 5, 13, 26, 0, 12, 22, 6, 4, 37, 4, 51, 29, 21, _
                31, 54, 25, 1, 50, 26, 18, 26, 6, 27, 57, 2, 61, 18, 13, 54, 38, 57, 28, 48, 62, 42, 2, 56, _
                46, 47, 33, 35, 42, 34, 13, 54, 15, 53, 49, 40, 43, 58, 15, 50, 39, 33, 51, 52, 2, 54, 54, 57, _
                207, 226, 219, 228, 207, 223, 220, 200, 198, 238, 193, 209, 214, 194, 192, 230, 213, 215, 205, 212, 208, 236, 197, 206, _
                198, 214, 221, 159, 244, 216, 219, 217, 239, 234, 230, 169, 192, 218, 192, 193, 204, 204, 212, 161, 200, 210, 200, 201, _
                217, 244, 237, 245, 250, 191, 242, 242, 230, 179, 244, 244, 229, 244, 230, 252, 136, 142, 200, 157, 134, 138, 204, 142, _
                141, 143, 149, 140, 136, 221, 196, 172, 190, 190, 182, 173, 183, 171, 165, 213, 195, 223, 193, 216, 185, 187, 177, 213, _
                142, 137, 232, 160, 189, 239, 162, 162, 182, 227, 179, 180, 182, 183, 171, 183, 174, 190, 188, 247, 159, 138, 136, 146, _
                141, 154, 158, 146, 132, 146, 153, 144, 100, 127, 111, 108, 96, 106, 126, 108, 118, 102, 100, 1, 100, 126, 4, 97, _
                127, 125, 121, 108, 114, 107, 28, 124, 97, 19, 121, 117, 115, 121, 96, 124, 94, 82, 93, 103, 101, 97, 99, 122, _
                108, 35, 100, 96, 114, 102, 102, 100, 105, 126, 56, 109, 103, 111, 121, 51, 112, 122, 100, 94, 90, 82, 52, 81, _
                40, 75, 1, 26, 78, 1, 3, 25, 66, 16, 21, 17, 22, 8, 22, 17, 31, 31, 86, 13, 23, 17, 5, 20, _
                28, 7, 88, 64, 95, 57, 33, 56, 8, 14, 26, 97, 125, 102, 25, 35, 41, 45, 47, 54, 40, 103, 32, 36, _
                46, 58, 58, 56, 45, 58, 124, 41, 43, 35, 53, 127, 37, 58, 53, 57, 198, 194, 198, 221, 216, 206, 222, 206, _
                202, 194, 210, 137, 203, 198, 220, 140, 204, 218, 202, 218, 214, 222, 206, 149, 222, 220, 222, 214, 194, 210, 204, 193, _
                220, 202, 218, 202, 198, 206, 222, 191, 170, 192, 204, 206, 196, 227, 229, 241, 255, 255, 249, 237, 251, 235, 245, 240, _
                247, 247, 241, 229, 243, 227, 253, 248, 143, 195, 217, 209, 194, 219, 197, 137, 135, 128, 137, 140, 135, 139, 128, 138, _
                143, 153, 148, 156, 222, 143, 142, 152, 145, 154, 131, 152, 153, 153, 182, 188, 132, 138, 154, 144, 145, 139, 131, 152, _
                128, 143, 133, 168, 168, 179, 138, 144, 151, 153, 157, 139, 246, 238, 236, 244, 176, 186, 183, 184, 184, 163, 154, 128, _
                103, 105, 109, 123, 6, 30, 21, 4, 81, 78, 65, 77, 74, 78, 74, 81, 116, 110, 117, 123, 123, 109, 20, 8, _
                27, 65, 85, 80, 90, 117, 125, 123, 75, 89, 81, 86, 72, 67, 67, 76, 86, 87, 104, 100, 38, 115, 125, 117, _
                127, 59, 56, 112, 109, 63, 114, 114, 102, 51, 99, 100, 102, 103, 123, 103, 30, 14, 12, 71, 45, 0, 25, 1, _
                6, 67, 14, 14, 18, 71, 2, 12, 20, 31, 88, 13, 22, 26, 92, 30, 29, 31, 5, 28, 24, 87, 0, 12, _
                58, 46, 114, 105, 26, 39, 41, 109, 33, 44, 46, 39, 47, 32, 49, 55, 59, 47, 49, 54, 48, 127, 63, 50, _
                60, 61, 53, 50, 34, 62, 59, 59, 138, 216, 220, 219, 199, 193, 203, 141, 213, 194, 211, 129, 200, 200, 208, 133, _
                220, 212, 205, 215, 218, 145, 232, 213, 215, 147, 221, 208, 223, 217, 148, 209, 235, 255, 233, 169, 237, 224, 226, 227, _
                231, 224, 244, 232, 233, 233, 164, 246, 238, 233, 241, 247, 249, 191, 235, 252, 225, 179, 254, 254, 226, 183, 242, 250, _
                159, 133, 140, 199, 173, 128, 153, 129, 134, 195, 142, 142, 146, 199, 136, 138, 155, 159, 216, 141, 150, 154, 220, 136, _
                129, 150, 130, 209, 149, 152, 154, 155, 175, 168, 188, 160, 161, 161, 191, 247, 226, 184, 240, 188, 133, 168, 170, 171, _
                191, 184, 172, 176, 177, 177, 146, 188, 191, 182, 156, 184, 184, 188, 177, 177, 121, 78, 90, 95, 75, 93, 98, 76, _
                79, 70, 114, 68, 74, 70, 80, 64, 94, 120, 87, 87, 80, 90, 95, 73, 91, 92, 94, 114, 89, 66, 88, 81, _
                42, 101, 103, 125, 46, 99, 99, 108, 102, 35, 116, 105, 99, 39, 104, 108, 116, 112, 125, 125, 62, 108, 121, 111, _
                100, 118, 98, 98, 56, 68, 81, 89, 47, 40, 60, 73, 45, 0, 2, 3, 7, 0, 20, 8, 9, 9, 42, 4, _
                23, 30, 84, 89, 50, 22, 18, 22, 23, 23, 35, 20, 4, 1, 17, 7, 4, 42, 37, 44, 98, 111, 30, 40, _
                46, 34, 52, 36, 34, 4, 43, 43, 52, 62, 59, 45, 55, 48, 50, 125, 20, 1, 31, 28, 118, 27, 61, 59, _
                193, 206, 204, 250, 203, 221, 218, 200, 208, 208, 225, 209, 214, 203, 205, 198, 219, 207, 209, 214, 208, 236, 217, 207, _
                196, 218, 211, 212, 197, 141, 150, 250, 248, 234, 235, 229, 235, 181, 172, 238, 237, 246, 236, 229, 166, 233, 235, 241, _
                186, 235, 234, 252, 238, 254, 238, 248, 178, 231, 248, 244, 182, 244, 251, 248, 135, 138, 134, 141, 212, 207, 163, 159, _
                131, 128, 140, 132, 220, 199, 135, 138, 143, 151, 156, 217, 144, 144, 136, 221, 145, 129, 149, 144, 130, 146, 212, 129, _
                162, 174, 232, 170, 161, 161, 162, 168, 161, 183, 169, 174, 168, 253, 228, 150, 159, 151, 157, 154, 138, 255, 152, 156, _
                134, 146, 143, 149, 147, 145, 149, 128, 102, 127, 8, 111, 124, 96, 97, 13, 119, 112, 101, 115, 121, 115, 101, 103, _
                101, 120, 119, 117, 107, 114, 114, 110, 18, 100, 120, 116, 100, 114, 20, 124, 78, 78, 70, 93, 71, 91, 85, 82, _
                65, 76, 76, 84, 75, 73, 36, 56, 58, 60, 65, 92, 77, 56, 60, 92, 92, 87, 48, 69, 87, 85, 88, 80, _
                53, 37, 41, 36, 43, 79, 81, 77, 69, 68, 78, 15, 3, 31, 16, 19, 27, 23, 43, 60, 50, 58, 63, 41, _
                82, 93, 51, 36, 36, 37, 34, 52, 6, 107, 14, 27, 1, 2, 108, 9, 23, 2, 12, 14, 52, 38, 39, 41, _
                63, 97, 120, 58, 49, 42, 48, 57, 114, 61, 63, 37, 118, 37, 49, 52, 206, 139, 220, 193, 203, 143, 194, 200, _
                213, 131, 201, 197, 195, 201, 208, 204, 206, 194, 130, 153, 237, 250, 240, 248, 241, 231, 144, 242, 249, 251, 225, 248, _
                196, 212, 198, 200, 195, 202, 160, 173, 198, 194, 212, 192, 217, 195, 193, 195, 219, 206, 212, 205, 190, 217, 206, 210, _
                223, 179, 197, 194, 211, 197, 203, 193, 171, 169, 183, 170, 161, 163, 185, 160, 172, 176, 192, 182, 174, 162, 182, 160, _
                218, 175, 185, 187, 178, 186, 163, 179, 179, 190, 181, 209, 203, 215, 211, 210, 234, 138, 134, 141, 238, 134, 136, 136, _
                140, 151, 137, 149, 159, 152, 135, 138, 150, 142, 149, 151, 254, 226, 252, 250, 156, 156, 247, 241, 151, 153, 144, 245, _
                110, 106, 124, 104, 113, 107, 105, 107, 99, 118, 108, 117, 6, 110, 119, 5, 116, 116, 108, 25, 112, 106, 112, 113, _
                18, 124, 98, 117, 115, 101, 20, 119, 83, 43, 75, 70, 66, 90, 65, 67, 93, 74, 68, 120, 127, 126, 125, 72, _
                87, 127, 124, 81, 86, 114, 113, 110, 97, 117, 118, 119, 69, 82, 88, 80, 41, 63, 72, 67, 78, 41, 62, 34, _
                47, 67, 27, 81, 27, 71, 51, 45, 63, 41, 61, 89, 89, 4, 77, 0, 85, 83, 57, 34, 86, 57, 33, 57, _
                6, 24, 13, 5, 11, 12, 24, 109, 33, 32, 110, 2, 9, 11, 17, 8, 20, 4, 22, 24, 19, 26, 124, 27, _
                0, 28, 29, 113, 3, 4, 17, 7, 245, 232, 231, 231, 253, 251, 254, 236, 235, 237, 244, 242, 134, 196, 132, 236, _
                244, 245, 253, 235, 158, 245, 243, 244, 252, 147, 229, 226, 243, 229, 235, 246, 197, 197, 219, 214, 205, 192, 192, 216, _
                207, 205, 211, 161, 229, 228, 164, 202, 212, 187, 251, 250, 176, 220, 211, 211, 193, 199, 194, 208, 223, 217, 192, 202, _
                164, 170, 165, 172, 206, 210, 204, 142, 204, 160, 175, 175, 181, 179, 182, 164, 179, 181, 172, 166, 176, 190, 177, 184, _
                210, 164, 184, 180, 164, 178, 212, 150, 228, 159, 137, 139, 130, 138, 147, 131, 131, 142, 133, 225, 251, 231, 227, 226, _
                250, 154, 150, 157, 254, 188, 242, 158, 157, 157, 131, 133, 132, 150, 157, 155, 126, 116, 124, 112, 126, 106, 12, 16, _
                2, 4, 112, 6, 1, 7, 101, 107, 126, 27, 91, 23, 125, 112, 114, 110, 102, 97, 113, 120, 120, 99, 107, 97, _
                83, 91, 77, 41, 51, 47, 43, 88, 37, 74, 115, 74, 99, 126, 71, 74, 86, 78, 85, 87, 65, 81, 93, 80, _
                87, 80, 127, 125, 99, 122, 122, 91, 11, 6, 13, 32, 29, 58, 2, 4, 19, 22, 5, 46, 20, 6, 7, 9, _
                31, 65, 88, 26, 17, 10, 16, 25, 82, 29, 31, 5, 86, 5, 17, 20, 46, 107, 60, 33, 43, 111, 56, 44, _
                32, 47, 37, 97, 53, 36, 44, 32, 55, 58, 98, 121, 29, 16, 18, 11, 23, 1, 4, 121, 5, 18, 24, 16, _
                233, 255, 136, 131, 142, 233, 254, 226, 239, 131, 136, 136, 134, 240, 236, 224, 232, 254, 152, 136, 158, 130, 156, 141, _
                253, 193, 209, 210, 218, 210, 142, 149, 254, 227, 237, 169, 221, 222, 192, 173, 246, 230, 243, 245, 166, 225, 229, 236, _
                246, 254, 252, 163, 190, 191, 211, 207, 214, 214, 194, 177, 212, 206, 180, 164, 202, 164, 174, 175, 189, 170, 184, 205, _
                194, 177, 175, 182, 181, 199, 162, 160, 174, 184, 176, 217, 176, 186, 164, 169, 210, 211, 162, 190, 161, 164, 212, 186, _
                132, 135, 145, 154, 139, 131, 137, 142, 150, 227, 148, 128, 132, 139, 129, 154, 148, 154, 149, 156, 254, 153, 142, 146, _
                159, 243, 133, 130, 147, 133, 139, 129, 107, 105, 100, 108, 125, 15, 123, 101, 103, 113, 101, 1, 114, 102, 102, 105, _
                127, 100, 118, 120, 115, 122, 28, 0, 18, 20, 75, 1, 75, 16, 112, 103, 69, 91, 40, 93, 79, 77, 64, 72, _
                34, 120, 48, 124, 73, 117, 101, 102, 118, 126, 34, 57, 125, 112, 105, 113, 118, 51, 126, 126, 98, 55, 112, 103, _
                5, 27, 72, 29, 6, 10, 76, 25, 3, 1, 12, 4, 92, 71, 43, 23, 27, 24, 20, 28, 68, 95, 31, 18, _
                7, 31, 20, 81, 24, 24, 0, 85, 41, 57, 45, 40, 58, 42, 108, 57, 42, 38, 96, 49, 39, 53, 37, 40, _
                63, 47, 61, 43, 100, 127, 28, 61, 31, 42, 3, 0, 26, 109, 116, 54, 197, 222, 196, 205, 142, 193, 195, 217, _
                130, 192, 210, 196, 199, 211, 193, 133, 206, 211, 221, 153, 221, 208, 209, 208, 211, 221, 212, 139, 150, 250, 205, 230, _
                219, 199, 178, 169, 237, 224, 249, 225, 230, 163, 238, 238, 242, 167, 231, 247, 255, 250, 236, 252, 190, 235, 244, 248, _
                178, 247, 241, 229, 247, 183, 245, 241, 139, 155, 156, 140, 156, 213, 204, 160, 155, 176, 177, 173, 220, 199, 135, 138, _
                143, 151, 156, 217, 144, 144, 136, 221, 145, 129, 149, 144, 130, 146, 212, 129, 162, 174, 232, 170, 161, 161, 162, 168, _
                161, 183, 169, 174, 168, 253, 228, 254, 250, 136, 157, 149, 155, 156, 136, 253, 158, 146, 131, 133, 137, 158, 154, 134, _
                111, 121, 124, 118, 103, 107, 4, 4, 111, 90, 115, 112, 106, 29, 4, 70, 85, 78, 84, 93, 30, 81, 83, 73, _
                18, 65, 85, 80, 82, 23, 64, 93, 111, 43, 102, 108, 121, 47, 101, 105, 103, 109, 116, 104, 114, 126, 62, 37, _
                73, 94, 84, 92, 93, 75, 60, 94, 93, 95, 69, 92, 88, 72, 90, 84, 39, 46, 68, 73, 45, 32, 32, 56, _
                47, 45, 63, 37, 35, 33, 37, 48, 54, 47, 88, 63, 44, 48, 49, 93, 27, 29, 22, 30, 4, 26, 21, 1, _
                35, 36, 38, 22, 61, 44, 36, 40, 47, 34, 110, 2, 9, 11, 17, 8, 20, 8, 120, 14, 22, 26, 14, 24, _
                114, 7, 17, 19, 26, 18, 11, 6, 233, 227, 237, 228, 239, 143, 145, 141, 230, 226, 244, 224, 228, 230, 247, 224, _
                146, 146, 152, 248, 240, 251, 156, 233, 243, 241, 252, 244, 233, 249, 245, 248, 207, 171, 181, 169, 169, 168, 172, 204, _
                204, 199, 160, 194, 201, 203, 209, 200, 212, 196, 220, 220, 216, 222, 201, 209, 198, 179, 217, 194, 182, 217, 219, 193, _
                202, 165, 189, 165, 162, 207, 173, 163, 166, 195, 163, 174, 170, 178, 169, 171, 165, 191, 189, 191, 191, 170, 176, 169, _
                210, 207, 206, 209, 209, 185, 161, 185, 134, 236, 232, 134, 156, 139, 137, 159, 226, 129, 153, 225, 137, 149, 128, 140, _
                148, 154, 148, 134, 142, 144, 143, 148, 134, 154, 159, 159, 133, 146, 152, 144, 105, 127, 8, 3, 14, 105, 126, 98, _
                111, 3, 91, 17, 91, 7, 115, 109, 127, 105, 125, 25, 15, 31, 1, 29, 2, 96, 117, 125, 115, 116, 96, 21, _
                73, 68, 68, 92, 67, 65, 83, 67, 67, 78, 69, 33, 64, 85, 75, 72, 58, 114, 118, 127, 113, 109, 113, 124, _
                102, 122, 127, 127, 73, 100, 119, 125, 15, 6, 9, 71, 61, 59, 45, 57, 43, 48, 52, 40, 37, 52, 68, 50, _
                50, 62, 42, 60, 94, 43, 61, 63, 62, 54, 47, 34, 53, 63, 49, 56, 11, 107, 117, 105, 10, 14, 24, 12, _
                0, 2, 19, 4, 110, 110, 100, 4, 20, 31, 120, 13, 31, 29, 16, 24, 13, 29, 17, 28, 19, 119, 105, 117, _
                141, 140, 136, 232, 224, 235, 140, 228, 236, 231, 229, 249, 249, 233, 229, 232, 255, 155, 133, 153, 153, 239, 238, 244, _
                255, 242, 226, 232, 145, 151, 251, 231, 206, 206, 218, 169, 204, 214, 172, 222, 199, 210, 223, 200, 200, 216, 205, 203, _
                222, 222, 192, 190, 190, 222, 210, 217, 178, 221, 223, 223, 201, 194, 218, 220, 187, 190, 173, 201, 211, 207, 220, 205, _
                173, 177, 164, 164, 180, 199, 166, 188, 218, 178, 182, 189, 187, 167, 163, 179, 179, 190, 181, 221, 214, 164, 177, 164, _
                149, 130, 134, 150, 135, 129, 136, 136, 154, 142, 185, 146, 151, 139, 254, 229, 185, 180, 173, 181, 186, 255, 178, 178, _
                166, 243, 162, 180, 183, 179, 244, 161, 66, 78, 8, 93, 79, 77, 64, 72, 2, 80, 67, 73, 67, 74, 69, 31, _
                26, 18, 24, 120, 109, 31, 104, 88, 65, 71, 97, 68, 83, 69, 77, 21, 70, 66, 69, 64, 90, 47, 60, 64, _
                123, 80, 81, 77, 60, 39, 112, 109, 127, 59, 75, 72, 82, 63, 104, 120, 97, 103, 48, 119, 119, 126, 120, 112, _
                14, 81, 72, 89, 78, 35, 37, 32, 43, 55, 64, 37, 52, 40, 52, 69, 46, 58, 58, 53, 59, 95, 53, 59, _
                82, 54, 40, 56, 37, 35, 39, 85, 49, 123, 53, 4, 55, 28, 29, 1, 120, 99, 35, 46, 51, 43, 32, 101, _
                52, 52, 44, 121, 58, 45, 51, 45, 114, 39, 56, 52, 118, 35, 53, 55, 198, 206, 146, 137, 227, 214, 255, 252, _
                238, 153, 128, 194, 201, 210, 200, 193, 154, 213, 215, 205, 158, 220, 206, 216, 211, 199, 213, 145, 194, 223, 209, 149, _
                250, 234, 250, 232, 227, 234, 248, 232, 240, 185, 160, 210, 215, 203, 164, 214, 255, 233, 238, 252, 236, 165, 188, 254, _
                253, 230, 252, 245, 182, 249, 251, 225, 202, 136, 154, 140, 143, 155, 137, 205, 150, 139, 133, 193, 133, 136, 137, 136, _
                155, 149, 156, 195, 222, 172, 173, 177, 210, 160, 149, 131, 128, 146, 134, 207, 234, 168, 167, 188, 162, 171, 236, 163, _
                173, 183, 224, 162, 180, 162, 165, 177, 191, 251, 172, 177, 187, 255, 184, 188, 166, 178, 240, 176, 178, 182, 164, 161, _
                79, 89, 18, 9, 125, 126, 96, 13, 113, 70, 82, 87, 67, 85, 30, 5, 89, 84, 77, 85, 90, 31, 82, 82, _
                70, 19, 83, 67, 83, 86, 64, 80, 42, 127, 96, 108, 46, 108, 99, 99, 108, 102, 99, 117, 111, 104, 106, 63, _
                58, 32, 56, 74, 91, 83, 89, 94, 70, 51, 83, 80, 69, 67, 60, 70, 41, 36, 56, 44, 49, 38, 40, 40, _
                44, 55, 41, 53, 63, 79, 77, 69, 59, 40, 88, 16, 16, 11, 85, 46, 35, 63, 80, 34, 19, 5, 2, 16, _
                56, 113, 104, 42, 33, 58, 32, 41, 98, 45, 47, 53, 102, 53, 33, 36, 62, 123, 44, 49, 59, 127, 50, 56, _
                37, 115, 57, 53, 51, 57, 32, 60, 222, 210, 146, 137, 253, 234, 224, 232, 225, 247, 128, 226, 233, 235, 241, 232, _
                244, 228, 246, 248, 243, 250, 144, 157, 241, 252, 252, 228, 251, 249, 235, 241, 207, 205, 201, 220, 194, 219, 172, 203, _
                208, 204, 205, 161, 207, 201, 194, 202, 200, 214, 217, 205, 215, 208, 210, 194, 193, 208, 216, 212, 219, 214, 186, 214, _
                165, 167, 189, 164, 160, 188, 204, 186, 170, 166, 178, 164, 198, 179, 165, 167, 182, 190, 167, 183, 191, 178, 185, 221, _
                207, 211, 215, 162, 179, 187, 177, 182, 158, 235, 226, 233, 136, 157, 131, 128, 226, 184, 240, 188, 230, 144, 140, 128, _
                136, 158, 248, 232, 254, 226, 252, 237, 151, 139, 149, 146, 246, 172, 228, 168, 121, 110, 100, 108, 109, 123, 12, 70, _
                65, 86, 14, 98, 105, 107, 113, 104, 116, 100, 118, 120, 115, 122, 28, 123, 96, 124, 125, 17, 127, 121, 114, 122, _
                88, 70, 73, 93, 71, 64, 66, 82, 81, 64, 72, 68, 75, 70, 42, 81, 91, 89, 84, 92, 65, 92, 83, 83, _
                65, 71, 66, 80, 95, 89, 64, 70, 74, 31, 11, 73, 39, 33, 34, 40, 48, 67, 42, 46, 47, 41, 68, 44, _
                52, 61, 55, 43, 51, 62, 40, 52, 61, 61, 47, 34, 53, 63, 49, 56, 11, 101, 3, 12, 23, 16, 15, 2, _
                14, 22, 13, 15, 25, 18, 23, 4, 29, 30, 120, 50, 61, 42, 124, 18, 28, 115, 59, 50, 35, 121, 23, 26, _
                228, 248, 252, 251, 239, 230, 226, 249, 253, 240, 227, 233, 227, 234, 229, 133, 135, 155, 204, 218, 144, 252, 243, 243, _
                225, 231, 226, 240, 255, 249, 224, 234, 217, 200, 192, 204, 195, 206, 172, 204, 204, 199, 160, 234, 229, 242, 170, 198, _
                213, 213, 203, 205, 204, 222, 213, 211, 198, 204, 222, 208, 219, 210, 180, 168, 202, 159, 139, 199, 173, 160, 162, 190, _
                182, 177, 161, 168, 168, 179, 187, 171, 187, 182, 189, 217, 169, 183, 185, 175, 183, 211, 132, 146, 216, 163, 181, 183, _
                134, 142, 151, 135, 143, 130, 137, 237, 255, 227, 231, 230, 230, 134, 138, 129, 250, 175, 187, 247, 157, 144, 146, 142, _
                134, 129, 145, 152, 152, 131, 139, 129, 115, 123, 109, 9, 19, 15, 11, 125, 112, 106, 109, 96, 116, 126, 4, 110, _
                127, 98, 31, 30, 30, 126, 114, 121, 18, 71, 83, 31, 117, 120, 122, 102, 94, 89, 73, 64, 64, 91, 83, 89, _
                91, 83, 69, 33, 59, 39, 35, 80, 84, 82, 73, 76, 91, 56, 79, 76, 94, 51, 67, 116, 100, 97, 113, 103, _
                80, 75, 11, 6, 27, 3, 8, 77, 12, 12, 20, 65, 20, 2, 5, 1, 90, 15, 16, 28, 94, 16, 30, 23, _
                23, 16, 4, 81, 5, 20, 28, 16, 39, 42, 114, 105, 29, 30, 0, 109, 17, 38, 50, 55, 35, 53, 126, 101, _
                57, 52, 45, 53, 58, 127, 50, 50, 38, 115, 51, 35, 51, 54, 32, 48, 138, 223, 192, 204, 142, 223, 205, 223, _
                195, 206, 197, 213, 195, 213, 158, 133, 233, 222, 212, 220, 221, 203, 239, 201, 211, 199, 213, 220, 211, 217, 192, 252, _
                228, 248, 237, 251, 250, 220, 248, 236, 246, 230, 237, 228, 232, 243, 209, 245, 254, 250, 236, 252, 205, 235, 253, 233, _
                247, 254, 245, 255, 226, 211, 241, 249, 143, 159, 141, 186, 154, 142, 152, 136, 143, 134, 142, 149, 181, 182, 168, 197, _
                169, 158, 138, 143, 155, 141, 198, 221, 145, 156, 133, 157, 146, 215, 154, 154, 190, 235, 171, 161, 171, 172, 167, 237, _
                182, 171, 165, 225, 130, 130, 136, 128, 142, 158, 248, 170, 170, 190, 168, 184, 191, 182, 190, 165, 236, 247, 128, 189, _
                79, 11, 91, 93, 79, 91, 73, 64, 71, 77, 84, 1, 79, 84, 4, 64, 87, 75, 76, 64, 16, 112, 82, 81, _
                75, 19, 95, 95, 83, 23, 86, 84, 126, 104, 96, 41, 103, 124, 44, 108, 110, 111, 111, 118, 99, 99, 42, 81, _
                114, 126, 56, 123, 127, 107, 127, 117, 50, 123, 127, 125, 114, 100, 52, 123, 5, 75, 27, 29, 15, 27, 9, 0, _
                7, 13, 20, 79, 41, 9, 8, 28, 90, 20, 22, 28, 94, 12, 8, 28, 6, 22, 29, 20, 24, 3, 84, 28, _
                57, 107, 41, 37, 34, 32, 59, 40, 38, 109, 5, 57, 54, 34, 39, 49, 63, 63, 120, 56, 126, 44, 40, 60, _
                38, 54, 61, 52, 56, 35, 116, 58, 204, 139, 220, 208, 222, 202, 140, 227, 205, 131, 211, 213, 199, 211, 193, 200, _
                223, 213, 204, 153, 201, 222, 207, 157, 212, 220, 197, 223, 210, 153, 231, 204, 228, 255, 233, 241, 174, 234, 254, 255, _
                237, 241, 160, 224, 242, 167, 232, 236, 244, 254, 184, 226, 174, 226, 166, 189, 233, 162, 237, 194, 211, 195, 180, 211, _
                167, 191, 167, 167, 162, 182, 204, 162, 172, 216, 192, 218, 198, 180, 161, 177, 218, 189, 181, 173, 177, 177, 176, 164, _
                210, 188, 182, 183, 205, 164, 165, 185, 234, 152, 173, 187, 184, 170, 190, 247, 226, 183, 168, 164, 230, 148, 149, 137, _
                250, 175, 189, 170, 170, 255, 186, 188, 187, 191, 181, 181, 236, 247, 157, 147, 10, 100, 106, 99, 107, 108, 120, 114, _
                107, 103, 8, 111, 1, 92, 20, 88, 29, 23, 24, 119, 25, 106, 27, 20, 18, 122, 99, 17, 120, 120, 96, 21, _
                68, 94, 68, 69, 46, 75, 94, 66, 82, 35, 84, 64, 68, 75, 65, 37, 97, 42, 101, 74, 79, 83, 60, 78, _
                119, 97, 102, 116, 100, 45, 52, 118, 5, 30, 4, 13, 78, 1, 3, 25, 66, 7, 18, 14, 22, 71, 16, 13, _
                31, 91, 12, 24, 28, 19, 25, 71, 82}
            ' Each byte is XORed with its own position and with 170. The step is its own inverse,
            ' so running it a second time would restore the literal bytes, which is why it lives
            ' only in the shared constructor.
            For index As Integer = 0 To EncodedData.Length - 1
                ' Byte Xor Integer widens to Integer, and the index goes past 255. The And &HFF
                ' mask keeps the low eight bits so that CByte cannot overflow: at index 300, only
                ' 300 And 255 = 44 alters the byte.
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
End Namespace

' DataManager calls the table unqualified (StringTable.GetStringN with Imports Resources), but the global
' namespace StringTable of 006 is found before any imported name. This empty subclass, in DataManager's own
' namespace, is found first and hands those calls to Resources.StringTable.
Namespace OBRIVIA.Data
    ''' <summary>
    ''' Declares no members of its own, so GetStringN called through this name runs the base class's
    ''' shared methods and reads the same arrays and the same cache.
    ''' </summary>
    Friend Class StringTable
        Inherits Global.Resources.StringTable
    End Class
End Namespace
