Imports System.Runtime.InteropServices

Namespace Resources
    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class StringTable

        Friend Shared EncodedData As Byte()
        Friend Shared DecodedStrings As String()

        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            DecodedStrings(index) = text
            Return text
        End Function

        Public Shared Function GetString0() As String
            Return If(DecodedStrings(0), Decode(0, 0, 29))
        End Function

        Public Shared Function GetString1() As String
            Return If(DecodedStrings(1), Decode(1, 29, 39))
        End Function

        Public Shared Function GetString2() As String
            Return If(DecodedStrings(2), Decode(2, 68, 13))
        End Function

        Public Shared Function GetString3() As String
            Return If(DecodedStrings(3), Decode(3, 81, 1))
        End Function

        Public Shared Function GetString4() As String
            Return If(DecodedStrings(4), Decode(4, 82, 1))
        End Function

        Public Shared Function GetString5() As String
            Return If(DecodedStrings(5), Decode(5, 83, 0))
        End Function

        Public Shared Function GetString6() As String
            Return If(DecodedStrings(6), Decode(6, 83, 10))
        End Function

        Public Shared Function GetString7() As String
            Return If(DecodedStrings(7), Decode(7, 93, 12))
        End Function

        Public Shared Function GetString8() As String
            Return If(DecodedStrings(8), Decode(8, 105, 3))
        End Function

        Public Shared Function GetString9() As String
            Return If(DecodedStrings(9), Decode(9, 108, 12))
        End Function

        Public Shared Function GetString10() As String
            Return If(DecodedStrings(10), Decode(10, 120, 2))
        End Function

        Public Shared Function GetString11() As String
            Return If(DecodedStrings(11), Decode(11, 122, 1))
        End Function

        Public Shared Function GetString12() As String
            Return If(DecodedStrings(12), Decode(12, 123, 38))
        End Function

        Public Shared Function GetString13() As String
            Return If(DecodedStrings(13), Decode(13, 161, 26))
        End Function

        Public Shared Function GetString14() As String
            Return If(DecodedStrings(14), Decode(14, 187, 12))
        End Function

        Public Shared Function GetString15() As String
            Return If(DecodedStrings(15), Decode(15, 199, 5))
        End Function

        Public Shared Function GetString16() As String
            Return If(DecodedStrings(16), Decode(16, 204, 14))
        End Function

        Public Shared Function GetString17() As String
            Return If(DecodedStrings(17), Decode(17, 218, 5))
        End Function

        Public Shared Function GetString18() As String
            Return If(DecodedStrings(18), Decode(18, 223, 6))
        End Function

        Public Shared Function GetString19() As String
            Return If(DecodedStrings(19), Decode(19, 229, 1))
        End Function

        Public Shared Function GetString20() As String
            Return If(DecodedStrings(20), Decode(20, 230, 2))
        End Function

        Public Shared Function GetString21() As String
            Return If(DecodedStrings(21), Decode(21, 232, 2))
        End Function

        Public Shared Function GetString22() As String
            Return If(DecodedStrings(22), Decode(22, 234, 3))
        End Function

        Public Shared Function GetString23() As String
            Return If(DecodedStrings(23), Decode(23, 237, 30))
        End Function

        Public Shared Function GetString24() As String
            Return If(DecodedStrings(24), Decode(24, 267, 32))
        End Function

        Public Shared Function GetString25() As String
            Return If(DecodedStrings(25), Decode(25, 299, 23))
        End Function

        Public Shared Function GetString26() As String
            Return If(DecodedStrings(26), Decode(26, 322, 36))
        End Function

        Public Shared Function GetString27() As String
            Return If(DecodedStrings(27), Decode(27, 358, 33))
        End Function

        Public Shared Function GetString28() As String
            Return If(DecodedStrings(28), Decode(28, 391, 45))
        End Function

        Public Shared Function GetString29() As String
            Return If(DecodedStrings(29), Decode(29, 436, 30))
        End Function

        Public Shared Function GetString30() As String
            Return If(DecodedStrings(30), Decode(30, 466, 32))
        End Function

        Public Shared Function GetString31() As String
            Return If(DecodedStrings(31), Decode(31, 498, 33))
        End Function

        Public Shared Function GetString32() As String
            Return If(DecodedStrings(32), Decode(32, 531, 37))
        End Function

        Public Shared Function GetString33() As String
            Return If(DecodedStrings(33), Decode(33, 568, 36))
        End Function

        Public Shared Function GetString34() As String
            Return If(DecodedStrings(34), Decode(34, 604, 39))
        End Function

        Public Shared Function GetString35() As String
            Return If(DecodedStrings(35), Decode(35, 643, 29))
        End Function

        Public Shared Function GetString36() As String
            Return If(DecodedStrings(36), Decode(36, 672, 24))
        End Function

        Public Shared Function GetString37() As String
            Return If(DecodedStrings(37), Decode(37, 696, 14))
        End Function

        Public Shared Function GetString38() As String
            Return If(DecodedStrings(38), Decode(38, 710, 12))
        End Function

        Public Shared Function GetString39() As String
            Return If(DecodedStrings(39), Decode(39, 722, 20))
        End Function

        Public Shared Function GetString40() As String
            Return If(DecodedStrings(40), Decode(40, 742, 74))
        End Function

        Public Shared Function GetString41() As String
            Return If(DecodedStrings(41), Decode(41, 816, 48))
        End Function

        Public Shared Function GetString42() As String
            Return If(DecodedStrings(42), Decode(42, 864, 34))
        End Function

        Public Shared Function GetString43() As String
            Return If(DecodedStrings(43), Decode(43, 898, 48))
        End Function

        Public Shared Function GetString44() As String
            Return If(DecodedStrings(44), Decode(44, 946, 35))
        End Function

        Public Shared Function GetString45() As String
            Return If(DecodedStrings(45), Decode(45, 981, 42))
        End Function

        Public Shared Function GetString46() As String
            Return If(DecodedStrings(46), Decode(46, 1023, 28))
        End Function

        Public Shared Function GetString47() As String
            Return If(DecodedStrings(47), Decode(47, 1051, 1))
        End Function

        Public Shared Function GetString48() As String
            Return If(DecodedStrings(48), Decode(48, 1052, 34))
        End Function

        Public Shared Function GetString49() As String
            Return If(DecodedStrings(49), Decode(49, 1086, 12))
        End Function

        Public Shared Function GetString50() As String
            Return If(DecodedStrings(50), Decode(50, 1098, 13))
        End Function

        Public Shared Function GetString51() As String
            Return If(DecodedStrings(51), Decode(51, 1111, 46))
        End Function

        Public Shared Function GetString52() As String
            Return If(DecodedStrings(52), Decode(52, 1157, 33))
        End Function

        Public Shared Function GetString53() As String
            Return If(DecodedStrings(53), Decode(53, 1190, 146))
        End Function

        Public Shared Function GetString54() As String
            Return If(DecodedStrings(54), Decode(54, 1336, 78))
        End Function

        Public Shared Function GetString55() As String
            Return If(DecodedStrings(55), Decode(55, 1414, 19))
        End Function

        Public Shared Function GetString56() As String
            Return If(DecodedStrings(56), Decode(56, 1433, 50))
        End Function

        Public Shared Function GetString57() As String
            Return If(DecodedStrings(57), Decode(57, 1483, 27))
        End Function

        Public Shared Function GetString58() As String
            Return If(DecodedStrings(58), Decode(58, 1510, 5))
        End Function

        Public Shared Function GetString59() As String
            Return If(DecodedStrings(59), Decode(59, 1515, 32))
        End Function

        Public Shared Function GetString60() As String
            Return If(DecodedStrings(60), Decode(60, 1547, 32))
        End Function

        Public Shared Function GetString61() As String
            Return If(DecodedStrings(61), Decode(61, 1579, 14))
        End Function

        Public Shared Function GetString62() As String
            Return If(DecodedStrings(62), Decode(62, 1593, 1))
        End Function

        Public Shared Function GetString63() As String
            Return If(DecodedStrings(63), Decode(63, 1594, 37))
        End Function

        Public Shared Function GetString64() As String
            Return If(DecodedStrings(64), Decode(64, 1631, 14))
        End Function

        Public Shared Function GetString65() As String
            Return If(DecodedStrings(65), Decode(65, 1645, 43))
        End Function

        Public Shared Function GetString66() As String
            Return If(DecodedStrings(66), Decode(66, 1688, 5))
        End Function

        Public Shared Function GetString67() As String
            Return If(DecodedStrings(67), Decode(67, 1693, 1))
        End Function

        Public Shared Function GetString68() As String
            Return If(DecodedStrings(68), Decode(68, 1694, 2))
        End Function

        Public Shared Function GetString69() As String
            Return If(DecodedStrings(69), Decode(69, 1696, 10))
        End Function

        Public Shared Function GetString70() As String
            Return If(DecodedStrings(70), Decode(70, 1706, 1))
        End Function

        Public Shared Function GetString71() As String
            Return If(DecodedStrings(71), Decode(71, 1707, 8))
        End Function

        Public Shared Function GetString72() As String
            Return If(DecodedStrings(72), Decode(72, 1715, 5))
        End Function

        Public Shared Function GetString73() As String
            Return If(DecodedStrings(73), Decode(73, 1720, 4))
        End Function

        Public Shared Function GetString74() As String
            Return If(DecodedStrings(74), Decode(74, 1724, 10))
        End Function

        Public Shared Function GetString75() As String
            Return If(DecodedStrings(75), Decode(75, 1734, 7))
        End Function

        Public Shared Function GetString76() As String
            Return If(DecodedStrings(76), Decode(76, 1741, 4))
        End Function

        Public Shared Function GetString77() As String
            Return If(DecodedStrings(77), Decode(77, 1745, 1))
        End Function

        Public Shared Function GetString78() As String
            Return If(DecodedStrings(78), Decode(78, 1746, 10))
        End Function

        Public Shared Function GetString79() As String
            Return If(DecodedStrings(79), Decode(79, 1756, 9))
        End Function

        Public Shared Function GetString80() As String
            Return If(DecodedStrings(80), Decode(80, 1765, 59))
        End Function

        Public Shared Function GetString81() As String
            Return If(DecodedStrings(81), Decode(81, 1824, 69))
        End Function

        Public Shared Function GetString82() As String
            Return If(DecodedStrings(82), Decode(82, 1893, 43))
        End Function

        Public Shared Function GetString83() As String
            Return If(DecodedStrings(83), Decode(83, 1936, 43))
        End Function

        Public Shared Function GetString84() As String
            Return If(DecodedStrings(84), Decode(84, 1979, 40))
        End Function

        Public Shared Function GetString85() As String
            Return If(DecodedStrings(85), Decode(85, 2019, 6))
        End Function

        Public Shared Function GetString86() As String
            Return If(DecodedStrings(86), Decode(86, 2025, 11))
        End Function

        Public Shared Function GetString87() As String
            Return If(DecodedStrings(87), Decode(87, 2036, 8))
        End Function

        Public Shared Function GetString88() As String
            Return If(DecodedStrings(88), Decode(88, 2044, 30))
        End Function

        Public Shared Function GetString89() As String
            Return If(DecodedStrings(89), Decode(89, 2074, 4))
        End Function

        Public Shared Function GetString90() As String
            Return If(DecodedStrings(90), Decode(90, 2078, 37))
        End Function

        Public Shared Function GetString91() As String
            Return If(DecodedStrings(91), Decode(91, 2115, 28))
        End Function

        Public Shared Function GetString92() As String
            Return If(DecodedStrings(92), Decode(92, 2143, 5))
        End Function

        Public Shared Function GetString93() As String
            Return If(DecodedStrings(93), Decode(93, 2148, 10))
        End Function

        Public Shared Function GetString94() As String
            Return If(DecodedStrings(94), Decode(94, 2158, 9))
        End Function

        Public Shared Function GetString95() As String
            Return If(DecodedStrings(95), Decode(95, 2167, 4))
        End Function

        Public Shared Function GetString96() As String
            Return If(DecodedStrings(96), Decode(96, 2171, 8))
        End Function

        Public Shared Function GetString97() As String
            Return If(DecodedStrings(97), Decode(97, 2179, 5))
        End Function

        Public Shared Function GetString98() As String
            Return If(DecodedStrings(98), Decode(98, 2184, 8))
        End Function

        Public Shared Function GetString99() As String
            Return If(DecodedStrings(99), Decode(99, 2192, 5))
        End Function

        Public Shared Function GetString100() As String
            Return If(DecodedStrings(100), Decode(100, 2197, 21))
        End Function

        Public Shared Function GetString101() As String
            Return If(DecodedStrings(101), Decode(101, 2218, 10))
        End Function

        Public Shared Function GetString102() As String
            Return If(DecodedStrings(102), Decode(102, 2228, 11))
        End Function

        Public Shared Function GetString103() As String
            Return If(DecodedStrings(103), Decode(103, 2239, 12))
        End Function

        Public Shared Function GetString104() As String
            Return If(DecodedStrings(104), Decode(104, 2251, 10))
        End Function

        Public Shared Function GetString105() As String
            Return If(DecodedStrings(105), Decode(105, 2261, 12))
        End Function

        Public Shared Function GetString106() As String
            Return If(DecodedStrings(106), Decode(106, 2273, 6))
        End Function

        Public Shared Function GetString107() As String
            Return If(DecodedStrings(107), Decode(107, 2279, 9))
        End Function

        Public Shared Function GetString108() As String
            Return If(DecodedStrings(108), Decode(108, 2288, 5))
        End Function

        Public Shared Function GetString109() As String
            Return If(DecodedStrings(109), Decode(109, 2293, 7))
        End Function

        Public Shared Function GetString110() As String
            Return If(DecodedStrings(110), Decode(110, 2300, 8))
        End Function

        Public Shared Function GetString111() As String
            Return If(DecodedStrings(111), Decode(111, 2308, 8))
        End Function

        Public Shared Function GetString112() As String
            Return If(DecodedStrings(112), Decode(112, 2316, 11))
        End Function

        Public Shared Function GetString113() As String
            Return If(DecodedStrings(113), Decode(113, 2327, 8))
        End Function

        Public Shared Function GetString114() As String
            Return If(DecodedStrings(114), Decode(114, 2335, 12))
        End Function

        Public Shared Function GetString115() As String
            Return If(DecodedStrings(115), Decode(115, 2347, 14))
        End Function

        Public Shared Function GetString116() As String
            Return If(DecodedStrings(116), Decode(116, 2361, 1))
        End Function

        Public Shared Function GetString117() As String
            Return If(DecodedStrings(117), Decode(117, 2362, 4))
        End Function

        Public Shared Function GetString118() As String
            Return If(DecodedStrings(118), Decode(118, 2366, 8))
        End Function

        Public Shared Function GetString119() As String
            Return If(DecodedStrings(119), Decode(119, 2374, 31))
        End Function

        Public Shared Function GetString120() As String
            Return If(DecodedStrings(120), Decode(120, 2405, 13))
        End Function

        Public Shared Function GetString121() As String
            Return If(DecodedStrings(121), Decode(121, 2418, 24))
        End Function

        Public Shared Function GetString122() As String
            Return If(DecodedStrings(122), Decode(122, 2442, 14))
        End Function

        Public Shared Function GetString123() As String
            Return If(DecodedStrings(123), Decode(123, 2456, 32))
        End Function

        Public Shared Function GetString124() As String
            Return If(DecodedStrings(124), Decode(124, 2488, 22))
        End Function

        Public Shared Function GetString125() As String
            Return If(DecodedStrings(125), Decode(125, 2510, 3))
        End Function

        Public Shared Function GetString126() As String
            Return If(DecodedStrings(126), Decode(126, 2513, 24))
        End Function

        Public Shared Function GetString127() As String
            Return If(DecodedStrings(127), Decode(127, 2537, 10))
        End Function

        Public Shared Function GetString128() As String
            Return If(DecodedStrings(128), Decode(128, 2547, 9))
        End Function

        Public Shared Function GetString129() As String
            Return If(DecodedStrings(129), Decode(129, 2556, 22))
        End Function

        Public Shared Function GetString130() As String
            Return If(DecodedStrings(130), Decode(130, 2578, 8))
        End Function

        Public Shared Function GetString131() As String
            Return If(DecodedStrings(131), Decode(131, 2586, 7))
        End Function

        Public Shared Function GetString132() As String
            Return If(DecodedStrings(132), Decode(132, 2593, 5))
        End Function

        Public Shared Function GetString133() As String
            Return If(DecodedStrings(133), Decode(133, 2598, 8))
        End Function

        Public Shared Function GetString134() As String
            Return If(DecodedStrings(134), Decode(134, 2606, 8))
        End Function

        Public Shared Function GetString135() As String
            Return If(DecodedStrings(135), Decode(135, 2614, 9))
        End Function

        Public Shared Function GetString136() As String
            Return If(DecodedStrings(136), Decode(136, 2623, 4))
        End Function

        Public Shared Function GetString137() As String
            Return If(DecodedStrings(137), Decode(137, 2627, 4))
        End Function

        Public Shared Function GetString138() As String
            Return If(DecodedStrings(138), Decode(138, 2631, 8))
        End Function

        Public Shared Function GetString139() As String
            Return If(DecodedStrings(139), Decode(139, 2639, 8))
        End Function

        Public Shared Function GetString140() As String
            Return If(DecodedStrings(140), Decode(140, 2647, 6))
        End Function

        Public Shared Function GetString141() As String
            Return If(DecodedStrings(141), Decode(141, 2653, 7))
        End Function

        Public Shared Function GetString142() As String
            Return If(DecodedStrings(142), Decode(142, 2660, 16))
        End Function

        Public Shared Function GetString143() As String
            Return If(DecodedStrings(143), Decode(143, 2676, 13))
        End Function

        Public Shared Function GetString144() As String
            Return If(DecodedStrings(144), Decode(144, 2689, 3))
        End Function

        Public Shared Function GetString145() As String
            Return If(DecodedStrings(145), Decode(145, 2692, 10))
        End Function

        Public Shared Function GetString146() As String
            Return If(DecodedStrings(146), Decode(146, 2702, 6))
        End Function

        Public Shared Function GetString147() As String
            Return If(DecodedStrings(147), Decode(147, 2708, 10))
        End Function

        Public Shared Function GetString148() As String
            Return If(DecodedStrings(148), Decode(148, 2718, 8))
        End Function

        Public Shared Function GetString149() As String
            Return If(DecodedStrings(149), Decode(149, 2726, 9))
        End Function

        Public Shared Function GetString150() As String
            Return If(DecodedStrings(150), Decode(150, 2735, 4))
        End Function

        Public Shared Function GetString151() As String
            Return If(DecodedStrings(151), Decode(151, 2739, 12))
        End Function

        Public Shared Function GetString152() As String
            Return If(DecodedStrings(152), Decode(152, 2751, 9))
        End Function

        Public Shared Function GetString153() As String
            Return If(DecodedStrings(153), Decode(153, 2760, 18))
        End Function

        Public Shared Function GetString154() As String
            Return If(DecodedStrings(154), Decode(154, 2778, 32))
        End Function

        Public Shared Function GetString155() As String
            Return If(DecodedStrings(155), Decode(155, 2810, 50))
        End Function

        Public Shared Function GetString156() As String
            Return If(DecodedStrings(156), Decode(156, 2860, 46))
        End Function

        Public Shared Function GetString157() As String
            Return If(DecodedStrings(157), Decode(157, 2906, 40))
        End Function

        Public Shared Function GetString158() As String
            Return If(DecodedStrings(158), Decode(158, 2946, 14))
        End Function

        Public Shared Function GetString159() As String
            Return If(DecodedStrings(159), Decode(159, 2960, 16))
        End Function

        Public Shared Function GetString160() As String
            Return If(DecodedStrings(160), Decode(160, 2976, 17))
        End Function

        Public Shared Function GetString161() As String
            Return If(DecodedStrings(161), Decode(161, 2993, 34))
        End Function

        Public Shared Function GetString162() As String
            Return If(DecodedStrings(162), Decode(162, 3027, 77))
        End Function

        Public Shared Function GetString163() As String
            Return If(DecodedStrings(163), Decode(163, 3104, 19))
        End Function

        Public Shared Function GetString164() As String
            Return If(DecodedStrings(164), Decode(164, 3123, 1))
        End Function

        Public Shared Function GetString165() As String
            Return If(DecodedStrings(165), Decode(165, 3124, 1))
        End Function

        Public Shared Function GetString166() As String
            Return If(DecodedStrings(166), Decode(166, 3125, 39))
        End Function

        Public Shared Function GetString167() As String
            Return If(DecodedStrings(167), Decode(167, 3164, 41))
        End Function

        Public Shared Function GetString168() As String
            Return If(DecodedStrings(168), Decode(168, 3205, 90))
        End Function

        Public Shared Function GetString169() As String
            Return If(DecodedStrings(169), Decode(169, 3295, 1))
        End Function

        Public Shared Function GetString170() As String
            Return If(DecodedStrings(170), Decode(170, 3296, 8))
        End Function

        Public Shared Function GetString171() As String
            Return If(DecodedStrings(171), Decode(171, 3304, 7))
        End Function

        Public Shared Function GetString172() As String
            Return If(DecodedStrings(172), Decode(172, 3311, 18))
        End Function

        Public Shared Function GetString173() As String
            Return If(DecodedStrings(173), Decode(173, 3329, 41))
        End Function

        Public Shared Function GetString174() As String
            Return If(DecodedStrings(174), Decode(174, 3370, 75))
        End Function

        Public Shared Function GetString175() As String
            Return If(DecodedStrings(175), Decode(175, 3445, 76))
        End Function

        Public Shared Function GetString176() As String
            Return If(DecodedStrings(176), Decode(176, 3521, 17))
        End Function

        Public Shared Function GetString177() As String
            Return If(DecodedStrings(177), Decode(177, 3538, 37))
        End Function

        Public Shared Function GetString178() As String
            Return If(DecodedStrings(178), Decode(178, 3575, 142))
        End Function

        Public Shared Function GetString179() As String
            Return If(DecodedStrings(179), Decode(179, 3717, 29))
        End Function

        Public Shared Function GetString180() As String
            Return If(DecodedStrings(180), Decode(180, 3746, 29))
        End Function

        Public Shared Function GetString181() As String
            Return If(DecodedStrings(181), Decode(181, 3775, 5))
        End Function

        Public Shared Function GetString182() As String
            Return If(DecodedStrings(182), Decode(182, 3780, 11))
        End Function

        Public Shared Function GetString183() As String
            Return If(DecodedStrings(183), Decode(183, 3791, 10))
        End Function

        Public Shared Function GetString184() As String
            Return If(DecodedStrings(184), Decode(184, 3801, 8))
        End Function

        Public Shared Function GetString185() As String
            Return If(DecodedStrings(185), Decode(185, 3809, 41))
        End Function

        Public Shared Function GetString186() As String
            Return If(DecodedStrings(186), Decode(186, 3850, 8))
        End Function

        Public Shared Function GetString187() As String
            Return If(DecodedStrings(187), Decode(187, 3858, 15))
        End Function

        Public Shared Function GetString188() As String
            Return If(DecodedStrings(188), Decode(188, 3873, 13))
        End Function

        Public Shared Function GetString189() As String
            Return If(DecodedStrings(189), Decode(189, 3886, 29))
        End Function

        Public Shared Function GetString190() As String
            Return If(DecodedStrings(190), Decode(190, 3915, 11))
        End Function

        Public Shared Function GetString191() As String
            Return If(DecodedStrings(191), Decode(191, 3926, 8))
        End Function

        Public Shared Function GetString192() As String
            Return If(DecodedStrings(192), Decode(192, 3934, 17))
        End Function

        Public Shared Function GetString193() As String
            Return If(DecodedStrings(193), Decode(193, 3951, 10))
        End Function

        Public Shared Function GetString194() As String
            Return If(DecodedStrings(194), Decode(194, 3961, 59))
        End Function

        Public Shared Function GetString195() As String
            Return If(DecodedStrings(195), Decode(195, 4020, 14))
        End Function

        Public Shared Function GetString196() As String
            Return If(DecodedStrings(196), Decode(196, 4034, 34))
        End Function

        Public Shared Function GetString197() As String
            Return If(DecodedStrings(197), Decode(197, 4068, 40))
        End Function

        Public Shared Function GetString198() As String
            Return If(DecodedStrings(198), Decode(198, 4108, 1))
        End Function

        Public Shared Function GetString199() As String
            Return If(DecodedStrings(199), Decode(199, 4109, 1))
        End Function

        Public Shared Function GetString200() As String
            Return If(DecodedStrings(200), Decode(200, 4110, 37))
        End Function

        Public Shared Function GetString201() As String
            Return If(DecodedStrings(201), Decode(201, 4147, 42))
        End Function

        Public Shared Function GetString202() As String
            Return If(DecodedStrings(202), Decode(202, 4189, 40))
        End Function

        Public Shared Function GetString203() As String
            Return If(DecodedStrings(203), Decode(203, 4229, 25))
        End Function

        Public Shared Function GetString204() As String
            Return If(DecodedStrings(204), Decode(204, 4254, 40))
        End Function

        Public Shared Function GetString205() As String
            Return If(DecodedStrings(205), Decode(205, 4294, 117))
        End Function

        Public Shared Function GetString206() As String
            Return If(DecodedStrings(206), Decode(206, 4411, 87))
        End Function

        Public Shared Function GetString207() As String
            Return If(DecodedStrings(207), Decode(207, 4498, 29))
        End Function

        Public Shared Function GetString208() As String
            Return If(DecodedStrings(208), Decode(208, 4527, 104))
        End Function

        Public Shared Function GetString209() As String
            Return If(DecodedStrings(209), Decode(209, 4631, 50))
        End Function

        Public Shared Function GetString210() As String
            Return If(DecodedStrings(210), Decode(210, 4681, 54))
        End Function

        Public Shared Function GetString211() As String
            Return If(DecodedStrings(211), Decode(211, 4735, 40))
        End Function

        Public Shared Function GetString212() As String
            Return If(DecodedStrings(212), Decode(212, 4775, 22))
        End Function

        Public Shared Function GetString213() As String
            Return If(DecodedStrings(213), Decode(213, 4797, 28))
        End Function

        Public Shared Function GetString214() As String
            Return If(DecodedStrings(214), Decode(214, 4825, 1))
        End Function

        Public Shared Function GetString215() As String
            Return If(DecodedStrings(215), Decode(215, 4826, 7))
        End Function

        Public Shared Function GetString216() As String
            Return If(DecodedStrings(216), Decode(216, 4833, 24))
        End Function

        Public Shared Function GetString217() As String
            Return If(DecodedStrings(217), Decode(217, 4857, 33))
        End Function

        Public Shared Function GetString218() As String
            Return If(DecodedStrings(218), Decode(218, 4890, 39))
        End Function

        Public Shared Function GetString219() As String
            Return If(DecodedStrings(219), Decode(219, 4929, 42))
        End Function

        Public Shared Function GetString220() As String
            Return If(DecodedStrings(220), Decode(220, 4971, 47))
        End Function

        Public Shared Function GetString221() As String
            Return If(DecodedStrings(221), Decode(221, 5018, 45))
        End Function

        Public Shared Function GetString222() As String
            Return If(DecodedStrings(222), Decode(222, 5063, 38))
        End Function

        Public Shared Function GetString223() As String
            Return If(DecodedStrings(223), Decode(223, 5101, 45))
        End Function

        Public Shared Function GetString224() As String
            Return If(DecodedStrings(224), Decode(224, 5146, 87))
        End Function

        Public Shared Function GetString225() As String
            Return If(DecodedStrings(225), Decode(225, 5233, 29))
        End Function

        Public Shared Function GetString226() As String
            Return If(DecodedStrings(226), Decode(226, 5262, 8))
        End Function

        Public Shared Function GetString227() As String
            Return If(DecodedStrings(227), Decode(227, 5270, 235))
        End Function

        Public Shared Function GetString228() As String
            Return If(DecodedStrings(228), Decode(228, 5505, 40))
        End Function

        Public Shared Function GetString229() As String
            Return If(DecodedStrings(229), Decode(229, 5545, 35))
        End Function

        Public Shared Function GetString230() As String
            Return If(DecodedStrings(230), Decode(230, 5580, 46))
        End Function

        Public Shared Function GetString231() As String
            Return If(DecodedStrings(231), Decode(231, 5626, 44))
        End Function

        Public Shared Function GetString232() As String
            Return If(DecodedStrings(232), Decode(232, 5670, 15))
        End Function

        Public Shared Function GetString233() As String
            Return If(DecodedStrings(233), Decode(233, 5685, 15))
        End Function

        Public Shared Function GetString234() As String
            Return If(DecodedStrings(234), Decode(234, 5700, 15))
        End Function

        Public Shared Function GetString235() As String
            Return If(DecodedStrings(235), Decode(235, 5715, 15))
        End Function

        Public Shared Function GetString236() As String
            Return If(DecodedStrings(236), Decode(236, 5730, 50))
        End Function

        Public Shared Function GetString237() As String
            Return If(DecodedStrings(237), Decode(237, 5780, 23))
        End Function

        Public Shared Function GetString238() As String
            Return If(DecodedStrings(238), Decode(238, 5803, 26))
        End Function

        Public Shared Function GetString239() As String
            Return If(DecodedStrings(239), Decode(239, 5829, 29))
        End Function

        Public Shared Function GetString240() As String
            Return If(DecodedStrings(240), Decode(240, 5858, 30))
        End Function

        Public Shared Function GetString241() As String
            Return If(DecodedStrings(241), Decode(241, 5888, 29))
        End Function

        Public Shared Function GetString242() As String
            Return If(DecodedStrings(242), Decode(242, 5917, 23))
        End Function

        Public Shared Function GetString243() As String
            Return If(DecodedStrings(243), Decode(243, 5940, 29))
        End Function

        Public Shared Function GetString244() As String
            Return If(DecodedStrings(244), Decode(244, 5969, 16))
        End Function

        Public Shared Function GetString245() As String
            Return If(DecodedStrings(245), Decode(245, 5985, 18))
        End Function

        Public Shared Function GetString246() As String
            Return If(DecodedStrings(246), Decode(246, 6003, 33))
        End Function

        Public Shared Function GetString247() As String
            Return If(DecodedStrings(247), Decode(247, 6036, 53))
        End Function

        Public Shared Function GetString248() As String
            Return If(DecodedStrings(248), Decode(248, 6089, 38))
        End Function

        Shared Sub New()
            DecodedStrings = New String(248) {}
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
                70, 82, 82, 93, 83, 23, 79, 5, 119, 49, 40, 114, 60, 114, 95, 72, 78, 70, 67, 85, 38, 68, 69, 86, _
                78, 51, 119, 123, 116, 113, 125, 112, 119, 51, 81, 66, 54, 121, 98, 116, 24, 8, 0, 8, 28, 71, 93, 95, _
                90, 74, 73, 65, 39, 52, 68, 38, 53, 55, 45, 52, 48, 32, 50, 60, 63, 54, 92, 81, 53, 54, 39, 33, _
                98, 61, 41, 37, 59, 42, 108, 12, 17, 99, 46, 55, 39, 53, 39, 45, 59, 41, 112, 109, 110, 111, 108, 116, _
                123, 115, 17, 2, 118, 19, 17, 6, 233, 249, 225, 249, 130, 143, 239, 236, 241, 247, 136, 207, 199, 202, 193, 133, _
                251, 232, 152, 215, 200, 222, 206, 222, 218, 210, 194, 153, 135, 133, 140, 156, 163, 171, 201, 218, 174, 223, 222, 194, _
                210, 198, 210, 213, 223, 216, 202, 196, 215, 222, 184, 223, 204, 208, 209, 189, 244, 253, 207, 253, 255, 228, 224, 240, _
                146, 159, 141, 135, 138, 138, 136, 157, 144, 140, 144, 132, 148, 147, 157, 205, 180, 174, 180, 181, 210, 223, 219, 142, _
                145, 155, 149, 156, 151, 208, 216, 213, 237, 175, 170, 166, 233, 227, 236, 234, 182, 162, 162, 173, 163, 224, 232, 229, _
                253, 160, 232, 164, 249, 243, 252, 250, 177, 188, 188, 164, 187, 185, 243, 249, 10, 101, 125, 101, 98, 6, 12, 122, _
                106, 102, 114, 100, 6, 73, 69, 72, 95, 27, 5, 25, 25, 68, 12, 64, 21, 112, 95, 68, 90, 83, 20, 91, _
                101, 127, 40, 123, 107, 110, 104, 45, 118, 107, 101, 33, 99, 127, 112, 96, 116, 127, 125, 125, 62, 111, 110, 114, _
                98, 118, 98, 101, 127, 114, 103, 53, 5, 13, 72, 18, 94, 18, 86, 77, 25, 82, 29, 53, 14, 2, 68, 54, _
                43, 55, 88, 10, 10, 30, 8, 24, 31, 22, 30, 5, 86, 30, 7, 85, 47, 38, 56, 61, 55, 97, 24, 44, _
                32, 47, 37, 2, 41, 50, 40, 33, 122, 53, 55, 45, 126, 51, 51, 60, 54, 115, 36, 57, 51, 119, 32, 52, _
                200, 199, 205, 137, 221, 204, 196, 200, 207, 194, 142, 226, 201, 210, 200, 193, 154, 213, 215, 205, 158, 205, 201, 211, _
                146, 199, 216, 212, 150, 198, 193, 208, 248, 242, 168, 242, 190, 242, 182, 173, 249, 178, 253, 221, 253, 249, 223, 217, _
                233, 199, 203, 196, 180, 160, 226, 193, 239, 239, 211, 254, 227, 251, 240, 181, 132, 132, 156, 201, 156, 138, 141, 137, _
                194, 151, 136, 132, 198, 142, 138, 137, 147, 149, 157, 217, 142, 158, 142, 156, 159, 150, 132, 148, 132, 132, 218, 169, _
                177, 181, 147, 151, 181, 178, 178, 177, 159, 232, 190, 157, 187, 132, 171, 176, 182, 191, 248, 183, 177, 171, 252, 169, _
                160, 178, 190, 162, 186, 182, 160, 176, 10, 95, 64, 76, 14, 67, 69, 67, 73, 70, 68, 1, 69, 72, 74, 75, _
                95, 88, 76, 80, 81, 81, 79, 19, 3, 19, 13, 17, 6, 108, 105, 25, 69, 89, 76, 76, 92, 47, 78, 84, _
                34, 88, 93, 110, 116, 99, 97, 119, 58, 121, 97, 57, 122, 122, 111, 126, 50, 114, 99, 114, 89, 101, 112, 112, _
                24, 45, 1, 12, 2, 11, 63, 40, 46, 38, 35, 53, 70, 71, 37, 54, 90, 87, 40, 24, 25, 26, 24, 44, _
                7, 22, 2, 8, 36, 24, 3, 59, 63, 38, 42, 44, 60, 28, 9, 1, 7, 0, 20, 97, 61, 116, 57, 107, _
                112, 119, 120, 11, 17, 8, 3, 19, 7, 30, 18, 20, 4, 127, 125, 117, 229, 253, 237, 251, 142, 135, 215, 157, _
                223, 138, 128, 224, 245, 135, 223, 148, 199, 155, 254, 235, 241, 242, 156, 149, 201, 129, 205, 152, 150, 204, 135, 200, _
                217, 206, 196, 204, 205, 219, 172, 246, 178, 254, 160, 199, 212, 200, 201, 165, 178, 224, 169, 228, 183, 191, 231, 175, _
                239, 179, 199, 217, 211, 197, 209, 181, 145, 216, 149, 201, 208, 207, 151, 217, 159, 195, 161, 175, 162, 199, 159, 214, _
                135, 219, 196, 196, 222, 132, 201, 128, 210, 188, 162, 181, 179, 165, 212, 183, 147, 235, 179, 250, 179, 155, 164, 168, _
                226, 176, 180, 174, 180, 162, 160, 229, 170, 169, 183, 186, 187, 187, 169, 175, 183, 243, 179, 190, 163, 187, 176, 245, _
                68, 68, 92, 9, 76, 74, 12, 93, 80, 70, 80, 64, 84, 66, 64, 11, 110, 83, 93, 25, 77, 75, 83, 79, _
                87, 87, 16, 65, 68, 88, 87, 80, 110, 126, 122, 108, 46, 108, 99, 120, 110, 103, 32, 111, 105, 115, 36, 103, _
                127, 59, 104, 107, 123, 111, 125, 111, 119, 119, 62, 69, 126, 114, 52, 102, 30, 4, 26, 12, 10, 79, 28, 31, _
                13, 0, 5, 5, 19, 21, 1, 69, 8, 30, 8, 22, 12, 11, 25, 25, 82, 18, 80, 23, 23, 30, 24, 0, _
                56, 46, 102, 58, 43, 61, 58, 40, 48, 39, 33, 53, 39, 103, 55, 42, 47, 41, 59, 60, 58, 62, 40, 60, _
                48, 50, 35, 52, 21, 56, 33, 57, 206, 139, 198, 198, 218, 143, 195, 221, 199, 205, 128, 213, 206, 194, 132, 198, _
                213, 213, 214, 220, 221, 203, 213, 210, 220, 157, 222, 222, 194, 210, 231, 240, 198, 206, 203, 221, 174, 204, 195, 216, _
                204, 215, 168, 171, 175, 167, 194, 215, 213, 214, 184, 177, 229, 175, 225, 180, 178, 208, 255, 228, 248, 227, 197, 224, _
                143, 153, 145, 170, 129, 154, 128, 137, 194, 141, 143, 149, 198, 132, 139, 144, 148, 143, 216, 141, 150, 154, 220, 143, _
                151, 144, 159, 131, 146, 132, 218, 167, 165, 188, 129, 173, 129, 173, 166, 168, 161, 183, 142, 160, 171, 162, 144, 164, _
                184, 183, 189, 151, 191, 178, 185, 147, 179, 190, 181, 129, 164, 184, 164, 176, 88, 95, 81, 127, 79, 67, 89, 72, _
                109, 79, 68, 119, 71, 75, 81, 64, 115, 72, 115, 92, 71, 70, 69, 68, 75, 30, 125, 124, 27, 83, 80, 18, _
                94, 44, 64, 65, 52, 98, 97, 55, 113, 112, 67, 110, 106, 114, 105, 107, 84, 122, 117, 124, 90, 122, 122, 124, _
                103, 127, 100, 69, 111, 103, 113, 81, 15, 13, 9, 28, 2, 27, 58, 12, 14, 22, 5, 40, 21, 46, 0, 0, _
                20, 15, 17, 13, 7, 54, 15, 62, 19, 31, 19, 4, 26, 22, 0, 16, 46, 15, 42, 29, 55, 63, 41, 0, _
                35, 59, 12, 36, 40, 32, 48, 45, 19, 40, 19, 60, 39, 28, 48, 47, 6, 42, 32, 52, 24, 34, 56, 57, _
                203, 201, 196, 204, 231, 220, 249, 195, 203, 210, 213, 196, 245, 200, 209, 215, 217, 222, 236, 216, 220, 211, 217, 244, _
                193, 254, 209, 193, 198, 210, 208, 248, 235, 251, 248, 236, 234, 204, 227, 225, 247, 238, 238, 210, 255, 244, 240, 224, _
                247, 181, 218, 246, 241, 243, 249, 252, 252, 179, 222, 196, 218, 219, 218, 218, 190, 203, 166, 188, 162, 163, 175, 130, _
                151, 143, 132, 193, 136, 136, 144, 197, 158, 158, 139, 154, 140, 150, 158, 152, 210, 135, 152, 148, 214, 148, 155, 153, _
                191, 166, 166, 243, 238, 134, 136, 136, 140, 151, 137, 149, 159, 239, 245, 233, 235, 242, 151, 149, 155, 255, 152, 159, _
                242, 186, 163, 241, 184, 184, 160, 245, 89, 94, 88, 89, 65, 93, 88, 72, 70, 13, 97, 116, 114, 104, 123, 108, _
                116, 120, 106, 124, 115, 122, 114, 105, 117, 118, 126, 116, 100, 118, 96, 112, 78, 43, 74, 80, 46, 75, 73, 75, _
                67, 86, 76, 85, 38, 70, 87, 37, 83, 95, 93, 87, 74, 86, 72, 68, 71, 125, 123, 127, 121, 96, 122, 53, _
                14, 10, 28, 8, 12, 14, 31, 8, 66, 23, 25, 17, 3, 73, 6, 12, 14, 52, 52, 60, 94, 59, 62, 93, _
                27, 0, 80, 31, 25, 3, 84, 6, 63, 59, 56, 38, 60, 59, 41, 41, 108, 55, 41, 47, 63, 46, 42, 49, _
                114, 106, 113, 23, 11, 18, 30, 24, 0, 123, 99, 120, 3, 57, 63, 59, 197, 220, 198, 137, 202, 206, 216, 204, _
                192, 194, 211, 196, 134, 211, 221, 213, 223, 149, 203, 212, 223, 211, 208, 212, 220, 199, 198, 208, 196, 212, 220, 212, _
                248, 163, 229, 232, 246, 166, 250, 236, 240, 224, 232, 224, 244, 175, 232, 234, 244, 252, 236, 252, 230, 235, 202, 220, _
                192, 208, 216, 208, 196, 165, 188, 214, 166, 164, 170, 141, 143, 155, 137, 137, 131, 151, 133, 149, 143, 138, 129, 129, _
                155, 143, 157, 141, 151, 146, 153, 213, 195, 203, 220, 197, 223, 147, 145, 150, 163, 166, 169, 165, 170, 160, 185, 175, _
                174, 166, 224, 177, 180, 162, 167, 172, 169, 178, 183, 183, 156, 150, 146, 156, 128, 138, 143, 149, 153, 130, 150, 153, _
                111, 66, 70, 93, 96, 122, 97, 111, 103, 113, 8, 16, 22, 14, 70, 76, 93, 82, 86, 77, 112, 106, 113, 127, _
                119, 97, 24, 0, 15, 30, 71, 88, 107, 103, 100, 96, 96, 123, 66, 88, 79, 65, 69, 83, 46, 50, 45, 119, _
                127, 122, 116, 91, 87, 81, 93, 79, 75, 76, 86, 93, 89, 86, 64, 65, 2, 14, 72, 29, 23, 31, 9, 77, _
                66, 10, 19, 65, 8, 8, 16, 69, 9, 14, 8, 9, 17, 13, 8, 24, 22, 93, 51, 30, 3, 27, 16, 85, _
                36, 36, 60, 105, 40, 38, 34, 41, 98, 55, 40, 36, 102, 36, 43, 41, 47, 54, 54, 121, 42, 38, 44, 56, _
                104, 115, 4, 57, 51, 119, 55, 58, 196, 205, 193, 206, 219, 221, 205, 217, 203, 204, 206, 129, 197, 200, 202, 203, _
                223, 216, 204, 208, 209, 209, 156, 206, 198, 193, 217, 223, 209, 151, 195, 212, 249, 171, 230, 230, 250, 175, 234, 226, _
                247, 237, 228, 175, 210, 239, 225, 165, 247, 250, 241, 247, 190, 251, 253, 233, 243, 179, 243, 254, 248, 249, 241, 246, _
                158, 130, 135, 135, 206, 156, 152, 159, 139, 141, 135, 193, 145, 134, 151, 197, 148, 148, 140, 217, 152, 144, 137, 147, _
                150, 221, 179, 158, 131, 155, 144, 213, 164, 164, 188, 233, 162, 160, 173, 169, 226, 183, 168, 164, 230, 178, 183, 160, _
                168, 251, 187, 182, 176, 177, 185, 190, 166, 186, 191, 191, 165, 237, 244, 174, 26, 86, 107, 70, 64, 65, 73, 78, _
                86, 74, 79, 79, 104, 70, 73, 64, 118, 82, 86, 82, 91, 91, 111, 88, 64, 69, 85, 67, 120, 86, 89, 80, _
                88, 110, 100, 104, 122, 106, 104, 78, 109, 109, 110, 100, 101, 115, 109, 106, 116, 88, 119, 108, 114, 123, 60, 115, _
                125, 103, 48, 125, 121, 118, 112, 53, 30, 3, 13, 73, 2, 6, 2, 6, 7, 7, 64, 18, 3, 21, 18, 0, _
                8, 8, 86, 42, 59, 51, 57, 62, 38, 83, 51, 30, 24, 25, 17, 22, 62, 34, 39, 39, 0, 46, 33, 40, _
                110, 99, 12, 40, 40, 44, 33, 33, 9, 62, 42, 47, 59, 45, 18, 60, 63, 54, 124, 113, 4, 50, 56, 52, _
                222, 206, 204, 234, 193, 193, 194, 200, 193, 215, 201, 206, 200, 135, 226, 247, 245, 246, 152, 245, 215, 209, 215, 216, _
                214, 224, 213, 195, 192, 210, 198, 198, 203, 251, 248, 229, 231, 236, 237, 249, 235, 236, 238, 210, 227, 245, 242, 236, _
                249, 254, 235, 163, 188, 208, 238, 252, 241, 255, 245, 171, 182, 244, 251, 224, 134, 143, 200, 135, 129, 155, 204, 157, _
                144, 134, 144, 128, 148, 130, 196, 145, 146, 158, 216, 154, 145, 146, 145, 156, 156, 151, 202, 209, 185, 133, 149, 150, _
                166, 174, 242, 233, 173, 160, 185, 161, 166, 227, 174, 174, 178, 231, 167, 183, 191, 186, 172, 188, 254, 171, 180, 184, _
                242, 176, 191, 191, 184, 178, 183, 161, 67, 68, 70, 19, 14, 124, 105, 97, 103, 96, 116, 1, 98, 102, 112, 100, _
                101, 127, 125, 127, 127, 106, 112, 105, 18, 117, 98, 126, 123, 23, 97, 102, 79, 89, 87, 93, 79, 77, 83, 78, _
                77, 79, 85, 76, 72, 84, 36, 82, 82, 94, 74, 92, 62, 86, 88, 88, 92, 71, 89, 69, 79, 72, 87, 90, _
                38, 62, 37, 39, 78, 82, 76, 74, 59, 38, 51, 70, 70, 38, 42, 33, 90, 47, 57, 59, 50, 58, 35, 51, _
                51, 62, 53, 81, 75, 87, 83, 82, 100, 37, 45, 49, 58, 57, 45, 33, 17, 6, 12, 4, 5, 19, 100, 107, _
                25, 14, 10, 11, 8, 30, 16, 125, 20, 1, 31, 28, 118, 19, 1, 20, 230, 228, 218, 200, 205, 195, 201, 151, _
                130, 192, 207, 212, 202, 195, 132, 203, 213, 207, 152, 203, 219, 222, 216, 157, 198, 219, 213, 145, 216, 210, 195, 149, _
                227, 239, 237, 231, 250, 230, 248, 244, 184, 163, 211, 196, 202, 194, 199, 209, 186, 216, 215, 213, 203, 210, 210, 194, _
                220, 210, 221, 212, 186, 183, 208, 212, 190, 170, 183, 173, 171, 169, 173, 184, 174, 183, 192, 167, 180, 168, 169, 197, _
                175, 168, 189, 171, 161, 171, 189, 191, 173, 176, 191, 189, 163, 186, 186, 166, 234, 156, 128, 140, 156, 138, 236, 153, _
                131, 129, 140, 132, 153, 137, 133, 136, 159, 251, 229, 249, 249, 248, 252, 156, 156, 151, 240, 152, 146, 146, 154, 129, _
                99, 127, 113, 118, 109, 96, 96, 120, 111, 109, 0, 28, 6, 0, 106, 106, 29, 27, 121, 119, 122, 31, 120, 124, _
                102, 114, 111, 117, 115, 113, 117, 96, 70, 95, 40, 64, 93, 47, 66, 66, 86, 35, 78, 84, 74, 75, 36, 74, _
                72, 95, 93, 75, 62, 93, 69, 61, 81, 92, 92, 68, 91, 89, 75, 92, 46, 18, 17, 16, 23, 34, 33, 9, _
                6, 43, 40, 12, 11, 20, 23, 3, 28, 29, 43, 60, 50, 58, 63, 41, 82, 89, 80, 55, 36, 56, 57, 85, _
                49, 123, 53, 105, 25, 7, 9, 31, 7, 99, 103, 58, 119, 58, 99, 101, 19, 8, 120, 23, 11, 19, 16, 14, _
                23, 31, 21, 18, 2, 119, 55, 54, 132, 232, 231, 229, 251, 226, 226, 242, 236, 226, 237, 228, 134, 225, 246, 234, _
                247, 155, 237, 234, 251, 237, 227, 254, 253, 253, 227, 229, 228, 246, 253, 251, 222, 216, 168, 234, 174, 198, 194, 195, _
                199, 209, 160, 203, 201, 206, 202, 165, 207, 200, 221, 203, 193, 220, 211, 211, 193, 204, 211, 222, 218, 194, 217, 219, _
                185, 203, 139, 138, 206, 160, 162, 205, 129, 128, 206, 162, 169, 169, 183, 177, 168, 186, 177, 183, 170, 160, 178, 188, _
                191, 182, 208, 204, 214, 148, 218, 182, 133, 133, 155, 157, 156, 142, 133, 131, 150, 156, 142, 128, 139, 130, 228, 146, _
                146, 158, 138, 156, 254, 188, 242, 137, 147, 145, 156, 148, 137, 153, 149, 152, 111, 11, 21, 9, 9, 8, 12, 108, _
                108, 103, 0, 66, 8, 100, 107, 107, 105, 111, 106, 120, 119, 113, 104, 98, 102, 106, 96, 116, 22, 10, 20, 18, _
                90, 44, 47, 41, 79, 65, 72, 45, 97, 45, 67, 78, 72, 84, 80, 87, 91, 82, 86, 77, 65, 75, 69, 77, _
                87, 51, 45, 49, 49, 66, 51, 92, 25, 32, 13, 16, 45, 32, 32, 56, 47, 45, 63, 47, 39, 42, 33, 38, _
                21, 23, 13, 20, 16, 49, 29, 16, 23, 58, 3, 36, 24, 30, 5, 0, 47, 4, 58, 40, 45, 35, 41, 119, _
                98, 32, 47, 52, 42, 35, 100, 43, 53, 47, 120, 43, 59, 62, 56, 125, 38, 59, 53, 113, 34, 54, 54, 57, _
                207, 139, 219, 202, 198, 202, 193, 204, 152, 131, 227, 238, 232, 241, 225, 247, 238, 147, 235, 252, 242, 250, 255, 233, _
                146, 153, 144, 247, 228, 248, 249, 149, 162, 162, 168, 222, 198, 202, 222, 200, 162, 178, 160, 188, 166, 183, 203, 247, _
                251, 248, 244, 252, 164, 191, 232, 245, 247, 179, 195, 192, 218, 183, 224, 240, 153, 159, 200, 143, 143, 134, 128, 136, _
                134, 217, 192, 193, 169, 181, 160, 160, 168, 219, 186, 160, 222, 206, 220, 178, 180, 181, 163, 180, 162, 215, 212, 167, _
                133, 156, 155, 233, 136, 138, 152, 142, 138, 227, 142, 132, 158, 147, 228, 229, 136, 148, 143, 138, 254, 144, 146, 145, _
                139, 128, 149, 157, 147, 148, 128, 245, 126, 106, 106, 101, 107, 112, 98, 108, 111, 102, 0, 103, 116, 104, 105, 5, _
                111, 104, 125, 107, 97, 107, 125, 127, 126, 118, 99, 17, 97, 127, 113, 103, 79, 43, 92, 72, 76, 67, 73, 82, _
                76, 66, 77, 68, 38, 58, 36, 34, 97, 43, 101, 62, 90, 77, 83, 77, 50, 71, 81, 83, 90, 82, 52, 110, _
                90, 22, 39, 27, 15, 12, 0, 8, 88, 67, 3, 14, 19, 11, 0, 69, 20, 20, 12, 89, 26, 13, 19, 13, _
                82, 7, 24, 20, 86, 3, 21, 23, 38, 46, 114, 105, 1, 61, 45, 46, 46, 38, 122, 97, 37, 40, 49, 41, _
                62, 123, 54, 54, 42, 127, 63, 47, 55, 50, 36, 52, 118, 35, 60, 48, 138, 219, 201, 219, 207, 194, 201, 217, _
                199, 209, 154, 129, 230, 199, 233, 220, 233, 234, 244, 131, 158, 220, 211, 200, 222, 215, 144, 223, 217, 195, 148, 214, _
                248, 238, 233, 253, 235, 175, 248, 229, 231, 163, 227, 238, 235, 234, 229, 235, 254, 161, 184, 212, 231, 204, 205, 209, _
                168, 179, 243, 254, 227, 251, 240, 181, 132, 132, 156, 201, 141, 157, 137, 140, 150, 134, 192, 149, 142, 130, 196, 129, _
                155, 143, 153, 217, 159, 155, 157, 141, 134, 150, 130, 203, 214, 186, 141, 166, 155, 135, 242, 233, 173, 160, 185, 161, _
                166, 227, 174, 174, 178, 231, 167, 183, 191, 186, 172, 188, 254, 171, 180, 184, 242, 176, 191, 191, 184, 178, 183, 161, _
                67, 68, 70, 19, 14, 20, 12, 126, 103, 111, 101, 98, 114, 7, 104, 100, 105, 111, 103, 112, 112, 108, 121, 111, _
                102, 108, 121, 117, 30, 30, 121, 76, 89, 90, 68, 51, 46, 108, 99, 120, 110, 103, 32, 111, 105, 115, 36, 119, _
                127, 122, 124, 57, 106, 119, 121, 61, 124, 118, 103, 49, 127, 115, 113, 123, 30, 2, 28, 16, 84, 79, 63, 40, _
                46, 38, 35, 53, 70, 36, 43, 41, 47, 54, 54, 38, 48, 62, 49, 56, 94, 83, 51, 62, 58, 34, 57, 59, _
                21, 15, 13, 15, 15, 26, 0, 25, 98, 5, 18, 14, 11, 103, 45, 43, 60, 52, 42, 52, 63, 43, 53, 50, _
                60, 12, 35, 50, 62, 50, 57, 52, 132, 232, 231, 229, 251, 226, 226, 254, 130, 244, 232, 228, 244, 226, 132, 241, _
                251, 249, 244, 252, 225, 236, 255, 245, 247, 254, 241, 145, 139, 151, 240, 244, 222, 202, 202, 200, 221, 202, 164, 164, _
                162, 194, 206, 197, 166, 211, 197, 199, 214, 222, 199, 215, 223, 210, 217, 189, 175, 179, 183, 182, 182, 214, 218, 209, _
                202, 168, 167, 165, 187, 162, 162, 178, 166, 166, 166, 160, 179, 171, 176, 197, 179, 168, 216, 183, 177, 171, 220, 179, _
                167, 191, 188, 209, 183, 185, 176, 213, 137, 132, 132, 156, 131, 129, 147, 137, 135, 133, 129, 148, 138, 147, 228, 249, _
                228, 251, 255, 151, 139, 147, 144, 250, 242, 156, 130, 149, 147, 133, 244, 151, 115, 11, 103, 123, 106, 102, 98, 108, _
                110, 124, 112, 110, 117, 110, 112, 108, 117, 117, 107, 124, 114, 122, 127, 105, 18, 25, 16, 119, 100, 120, 121, 21, _
                113, 59, 117, 41, 89, 71, 73, 95, 71, 35, 49, 33, 59, 39, 52, 86, 95, 87, 93, 90, 74, 63, 95, 82, _
                94, 70, 93, 95, 73, 89, 85, 88, 47, 75, 46, 59, 33, 34, 76, 4, 12, 5, 15, 19, 11, 6, 16, 12, _
                21, 21, 39, 10, 29, 23, 25, 16, 19, 93, 35, 37, 55, 35, 61, 38, 30, 2, 11, 26, 110, 24, 4, 8, _
                16, 6, 96, 21, 7, 5, 8, 0, 5, 8, 27, 17, 27, 18, 29, 125, 111, 115, 20, 16, 2, 22, 22, 20, _
                249, 238, 128, 128, 142, 238, 226, 233, 130, 247, 225, 227, 234, 226, 251, 235, 251, 246, 253, 153, 131, 159, 155, 154, _
                146, 242, 254, 245, 150, 254, 250, 241, 207, 211, 215, 199, 207, 194, 201, 173, 191, 163, 167, 209, 212, 206, 201, 196, _
                200, 194, 191, 185, 209, 205, 216, 216, 192, 179, 210, 200, 182, 196, 209, 196, 181, 162, 166, 182, 167, 161, 168, 168, _
                186, 196, 192, 160, 168, 163, 196, 171, 181, 181, 167, 172, 176, 182, 173, 168, 183, 211, 205, 209, 198, 215, 187, 167, _
                142, 142, 154, 233, 140, 150, 236, 132, 140, 135, 133, 153, 153, 137, 133, 136, 159, 247, 248, 138, 155, 142, 131, 148, _
                156, 140, 153, 159, 146, 146, 140, 152, 83, 120, 121, 101, 20, 15, 79, 66, 87, 79, 68, 1, 72, 72, 80, 5, _
                72, 94, 89, 93, 30, 75, 84, 88, 18, 71, 81, 83, 90, 82, 20, 70, 105, 99, 109, 100, 111, 53, 44, 36, _
                34, 66, 83, 33, 82, 98, 119, 113, 75, 110, 125, 107, 103, 63, 80, 84, 95, 90, 68, 49, 38, 90, 109, 70, _
                59, 39, 82, 73, 26, 7, 9, 77, 49, 50, 44, 65, 18, 2, 23, 17, 90, 29, 25, 16, 18, 26, 24, 71, _
                82, 67, 80, 61, 63, 58, 61, 33, 106, 15, 26, 6, 30, 111, 24, 12, 0, 15, 5, 97, 15, 1, 100, 0, _
                2, 18, 11, 13, 13, 127, 39, 109, 47, 30, 41, 2, 7, 27, 110, 117, 201, 196, 221, 197, 202, 143, 194, 194, _
                214, 131, 196, 211, 201, 215, 132, 209, 210, 222, 152, 205, 223, 221, 208, 216, 136, 147, 253, 200, 229, 230, 248, 143, _
                170, 232, 231, 252, 226, 235, 172, 227, 237, 247, 160, 226, 244, 226, 229, 241, 255, 187, 236, 241, 251, 191, 236, 252, _
                224, 242, 253, 244, 226, 242, 230, 175, 202, 184, 185, 165, 206, 188, 137, 159, 148, 134, 146, 219, 198, 132, 139, 144, _
                150, 159, 216, 151, 145, 139, 220, 158, 128, 150, 145, 133, 147, 215, 128, 157, 175, 235, 171, 166, 163, 162, 173, 163, _
                166, 249, 224, 146, 151, 139, 228, 150, 191, 169, 174, 188, 172, 229, 252, 190, 189, 166, 188, 181, 246, 185, 187, 161, _
                10, 72, 90, 76, 79, 91, 73, 13, 86, 75, 69, 1, 66, 70, 80, 68, 26, 90, 92, 88, 78, 75, 89, 79, _
                8, 19, 99, 96, 122, 23, 103, 80, 120, 125, 109, 123, 52, 47, 111, 98, 119, 111, 100, 33, 104, 104, 112, 37, _
                121, 105, 125, 120, 106, 122, 60, 105, 122, 118, 48, 114, 121, 121, 122, 112, 9, 31, 1, 6, 0, 85, 76, 86, _
                66, 48, 37, 45, 35, 36, 48, 69, 57, 58, 43, 45, 86, 44, 63, 50, 34, 54, 47, 56, 50, 50, 58, 33, _
                3, 31, 17, 97, 103, 111, 13, 30, 98, 42, 46, 53, 111, 20, 21, 9, 122, 8, 61, 43, 40, 58, 46, 103, _
                114, 48, 63, 36, 58, 51, 116, 59, 197, 223, 136, 219, 203, 206, 200, 141, 214, 203, 197, 129, 200, 194, 211, 133, _
                211, 223, 221, 215, 202, 214, 200, 196, 136, 147, 227, 244, 250, 242, 247, 225, 170, 200, 199, 197, 219, 194, 194, 210, _
                204, 194, 205, 196, 170, 167, 199, 202, 214, 206, 213, 215, 193, 219, 217, 219, 211, 198, 220, 197, 182, 209, 198, 218, _
                167, 203, 161, 167, 168, 160, 190, 160, 163, 183, 169, 174, 168, 184, 183, 166, 178, 190, 181, 184, 208, 188, 179, 177, _
                167, 190, 190, 162, 214, 160, 188, 176, 152, 142, 232, 157, 143, 141, 128, 136, 157, 141, 129, 140, 131, 231, 249, 229, _
                253, 136, 157, 149, 155, 156, 136, 253, 248, 243, 150, 131, 153, 154, 244, 174, 26, 86, 8, 126, 102, 106, 126, 104, _
                2, 18, 0, 28, 6, 23, 97, 125, 127, 120, 24, 66, 14, 66, 111, 120, 126, 118, 115, 101, 22, 92, 87, 64, _
                36, 72, 71, 69, 91, 66, 66, 82, 76, 66, 77, 68, 38, 65, 86, 74, 87, 59, 81, 87, 88, 80, 78, 80, _
                83, 71, 89, 94, 88, 72, 71, 86, 34, 46, 37, 40, 64, 59, 45, 47, 46, 38, 63, 34, 41, 41, 55, 49, _
                40, 58, 49, 55, 42, 44, 92, 9, 17, 83, 57, 63, 56, 50, 38, 85, 0, 4, 1, 7, 110, 6, 2, 11, _
                13, 17, 13, 0, 18, 14, 11, 11, 5, 8, 27, 17, 27, 18, 29, 115, 25, 22, 9, 14, 21, 24, 24, 0, _
                231, 229, 247, 252, 253, 238, 235, 232, 130, 200, 195, 212, 134, 232, 234, 133, 209, 216, 205, 151, 253, 240, 242, 238, _
                230, 225, 241, 248, 248, 227, 235, 230, 201, 195, 205, 196, 207, 175, 177, 173, 246, 224, 174, 194, 201, 201, 215, 209, _
                200, 218, 209, 215, 202, 192, 207, 222, 218, 214, 221, 208, 182, 214, 218, 209, 202, 128, 139, 156, 192, 172, 163, 163, _
                177, 183, 178, 160, 175, 169, 176, 186, 180, 186, 181, 188, 222, 194, 220, 137, 145, 221, 179, 190, 184, 164, 160, 167, _
                139, 130, 134, 157, 145, 129, 141, 128, 135, 227, 151, 137, 131, 149, 129, 229, 174, 184, 246, 141, 159, 157, 144, 152, _
                141, 157, 145, 156, 147, 247, 233, 245, 13, 12, 8, 104, 96, 107, 12, 89, 65, 13, 99, 110, 104, 116, 112, 119, _
                123, 114, 118, 109, 97, 107, 101, 109, 119, 19, 13, 17, 17, 103, 102, 124, 71, 74, 90, 80, 46, 68, 73, 84, _
                37, 36, 32, 64, 72, 67, 36, 113, 121, 53, 91, 86, 80, 76, 72, 79, 83, 90, 94, 69, 73, 67, 77, 69, _
                47, 75, 85, 73, 73, 58, 34, 36, 51, 54, 37, 70, 53, 54, 40, 69, 41, 30, 10, 15, 27, 13, 70, 93, _
                17, 28, 5, 29, 18, 87, 26, 26, 62, 107, 58, 44, 47, 43, 108, 57, 42, 38, 96, 46, 36, 45, 33, 38, _
                46, 123, 43, 58, 54, 58, 49, 60, 104, 115, 3, 0, 26, 119, 7, 48, 216, 221, 205, 219, 148, 143, 207, 194, _
                215, 207, 196, 129, 200, 200, 208, 133, 217, 201, 221, 216, 202, 218, 156, 201, 218, 214, 144, 193, 215, 197, 213, 216, _
                239, 255, 237, 251, 180, 175, 223, 232, 238, 230, 227, 245, 213, 243, 229, 241, 255, 246, 253, 247, 234, 214, 242, 238, _
                247, 225, 228, 194, 226, 246, 224, 240, 135, 142, 134, 157, 187, 159, 136, 140, 150, 134, 179, 149, 135, 147, 129, 136, _
                159, 149, 140, 189, 155, 147, 153, 137, 151, 160, 132, 144, 130, 146, 153, 144, 164, 191, 155, 152, 130, 239, 159, 168, _
                176, 181, 165, 179, 252, 231, 167, 170, 175, 183, 188, 249, 176, 176, 168, 253, 177, 187, 181, 178, 189, 247, 160, 189, _
                79, 11, 108, 108, 98, 106, 120, 104, 2, 80, 84, 64, 82, 66, 73, 64, 84, 79, 2, 25, 106, 87, 89, 29, _
                65, 71, 81, 69, 83, 90, 81, 91, 126, 43, 97, 122, 46, 106, 97, 125, 118, 122, 46, 78, 104, 107, 125, 37, _
                117, 117, 125, 57, 124, 126, 104, 126, 122, 51, 121, 98, 54, 118, 120, 121, 5, 28, 13, 13, 64, 59, 4, 8, _
                66, 1, 1, 21, 5, 15, 68, 13, 21, 23, 28, 10, 94, 17, 19, 93, 1, 7, 17, 5, 19, 26, 17, 27, _
                62, 101, 7, 39, 34, 54, 108, 34, 44, 38, 96, 50, 50, 38, 48, 32, 55, 62, 54, 45, 126, 54, 47, 125, _
                51, 63, 60, 62, 33, 50, 48, 123, 239, 211, 216, 204, 205, 219, 201, 201, 130, 194, 128, 210, 210, 198, 208, 192, _
                215, 222, 214, 205, 158, 208, 218, 157, 198, 202, 192, 212, 150, 249, 219, 149, 249, 255, 233, 253, 235, 226, 233, 227, _
                246, 163, 247, 224, 245, 167, 226, 234, 239, 245, 252, 183, 205, 230, 242, 233, 243, 235, 176, 244, 228, 229, 251, 231, _
                202, 138, 156, 201, 130, 134, 130, 136, 194, 152, 208, 156, 220, 199, 159, 212, 135, 168, 189, 173, 222, 185, 177, 169, _
                189, 189, 188, 168, 214, 184, 186, 206, 234, 240, 232, 154, 139, 155, 236, 139, 143, 151, 143, 143, 138, 158, 228, 138, _
                156, 157, 227, 138, 143, 147, 252, 142, 183, 161, 166, 180, 164, 237, 244, 161, 66, 78, 8, 122, 127, 99, 12, 89, _
                71, 80, 84, 1, 64, 70, 77, 73, 95, 95, 2, 25, 119, 121, 28, 114, 112, 121, 117, 114, 98, 104, 125, 113, _
                34, 69, 47, 114, 62, 114, 43, 33, 34, 77, 39, 84, 33, 46, 36, 76, 73, 59, 86, 86, 74, 63, 82, 72, _
                94, 95, 48, 85, 68, 88, 68, 53, 62, 42, 42, 37, 43, 79, 23, 92, 31, 48, 49, 45, 70, 52, 1, 23, _
                12, 30, 10, 67, 94, 28, 19, 8, 30, 23, 80, 31, 25, 3, 84, 17, 56, 36, 56, 105, 58, 39, 41, 109, _
                54, 34, 34, 45, 35, 125, 100}
            For index As Integer = 0 To EncodedData.Length - 1
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
End Namespace

' DataManager calls the table unqualified (StringTable.GetStringN with Imports Resources), but the global
' namespace StringTable of 006 is found before any imported name. This empty subclass, in DataManager's own
' namespace, is found first and hands those calls to Resources.StringTable.
Namespace OBRIVIA.Data
    Friend Class StringTable
        Inherits Global.Resources.StringTable
    End Class
End Namespace
