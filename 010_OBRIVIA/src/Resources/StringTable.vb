Imports System.Runtime.InteropServices

Namespace Global.Resources
    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class StringTable

        Friend Shared EncodedData As Byte()
        Friend Shared DecodedStrings As String()

        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            DecodedStrings(index) = text
            Return text
        End Function

        Public Shared Function CachedText0() As String
            Return If(DecodedStrings(0), Decode(0, 0, 11))
        End Function

        Public Shared Function CachedText1() As String
            Return If(DecodedStrings(1), Decode(1, 11, 4))
        End Function

        Public Shared Function CachedText6() As String
            Return If(DecodedStrings(6), Decode(6, 15, 14))
        End Function

        Public Shared Function CachedText12() As String
            Return If(DecodedStrings(12), Decode(12, 29, 10))
        End Function

        Public Shared Function CachedText23() As String
            Return If(DecodedStrings(23), Decode(23, 39, 19))
        End Function

        Public Shared Function CachedText24() As String
            Return If(DecodedStrings(24), Decode(24, 58, 6))
        End Function

        Public Shared Function CachedText27() As String
            Return If(DecodedStrings(27), Decode(27, 64, 12))
        End Function

        Public Shared Function CachedText39() As String
            Return If(DecodedStrings(39), Decode(39, 76, 17))
        End Function

        Public Shared Function CachedText45() As String
            Return If(DecodedStrings(45), Decode(45, 93, 5))
        End Function

        Public Shared Function CachedText47() As String
            Return If(DecodedStrings(47), Decode(47, 98, 5))
        End Function

        Public Shared Function CachedText50() As String
            Return If(DecodedStrings(50), Decode(50, 103, 4))
        End Function

        Public Shared Function CachedText56() As String
            Return If(DecodedStrings(56), Decode(56, 107, 0))
        End Function

        Public Shared Function CachedText57() As String
            Return If(DecodedStrings(57), Decode(57, 107, 9))
        End Function

        Public Shared Function CachedText58() As String
            Return If(DecodedStrings(58), Decode(58, 116, 14))
        End Function

        Public Shared Function CachedText61() As String
            Return If(DecodedStrings(61), Decode(61, 130, 19))
        End Function

        Public Shared Function CachedText63() As String
            Return If(DecodedStrings(63), Decode(63, 149, 8))
        End Function

        Public Shared Function CachedText66() As String
            Return If(DecodedStrings(66), Decode(66, 157, 15))
        End Function

        Public Shared Function CachedText67() As String
            Return If(DecodedStrings(67), Decode(67, 172, 49))
        End Function

        Public Shared Function CachedText68() As String
            Return If(DecodedStrings(68), Decode(68, 221, 14))
        End Function

        Public Shared Function CachedText69() As String
            Return If(DecodedStrings(69), Decode(69, 235, 122))
        End Function

        Public Shared Function CachedText70() As String
            Return If(DecodedStrings(70), Decode(70, 357, 6))
        End Function

        Public Shared Function CachedText76() As String
            Return If(DecodedStrings(76), Decode(76, 363, 11))
        End Function

        Public Shared Function CachedText77() As String
            Return If(DecodedStrings(77), Decode(77, 374, 11))
        End Function

        Public Shared Function CachedText81() As String
            Return If(DecodedStrings(81), Decode(81, 385, 136))
        End Function

        Public Shared Function CachedText82() As String
            Return If(DecodedStrings(82), Decode(82, 521, 5))
        End Function

        Public Shared Function CachedText87() As String
            Return If(DecodedStrings(87), Decode(87, 526, 18))
        End Function

        Public Shared Function CachedText88() As String
            Return If(DecodedStrings(88), Decode(88, 544, 71))
        End Function

        Public Shared Function CachedText89() As String
            Return If(DecodedStrings(89), Decode(89, 615, 62))
        End Function

        Public Shared Function CachedText90() As String
            Return If(DecodedStrings(90), Decode(90, 677, 67))
        End Function

        Public Shared Function CachedText91() As String
            Return If(DecodedStrings(91), Decode(91, 744, 58))
        End Function

        Public Shared Function CachedText92() As String
            Return If(DecodedStrings(92), Decode(92, 802, 16))
        End Function

        Public Shared Function CachedText93() As String
            Return If(DecodedStrings(93), Decode(93, 818, 65))
        End Function

        Public Shared Function CachedText94() As String
            Return If(DecodedStrings(94), Decode(94, 883, 17))
        End Function

        Public Shared Function CachedText95() As String
            Return If(DecodedStrings(95), Decode(95, 900, 66))
        End Function

        Public Shared Function CachedText96() As String
            Return If(DecodedStrings(96), Decode(96, 966, 18))
        End Function

        Public Shared Function CachedText97() As String
            Return If(DecodedStrings(97), Decode(97, 984, 74))
        End Function

        Public Shared Function CachedText98() As String
            Return If(DecodedStrings(98), Decode(98, 1058, 65))
        End Function

        Public Shared Function CachedText99() As String
            Return If(DecodedStrings(99), Decode(99, 1123, 9))
        End Function

        Public Shared Function CachedText100() As String
            Return If(DecodedStrings(100), Decode(100, 1132, 5))
        End Function

        Public Shared Function CachedText101() As String
            Return If(DecodedStrings(101), Decode(101, 1137, 55))
        End Function

        Public Shared Function CachedText102() As String
            Return If(DecodedStrings(102), Decode(102, 1192, 4))
        End Function

        Public Shared Function CachedText103() As String
            Return If(DecodedStrings(103), Decode(103, 1196, 10))
        End Function

        Public Shared Function CachedText104() As String
            Return If(DecodedStrings(104), Decode(104, 1206, 5))
        End Function

        Public Shared Function CachedText105() As String
            Return If(DecodedStrings(105), Decode(105, 1211, 56))
        End Function

        Public Shared Function CachedText106() As String
            Return If(DecodedStrings(106), Decode(106, 1267, 4))
        End Function

        Public Shared Function CachedText108() As String
            Return If(DecodedStrings(108), Decode(108, 1271, 13))
        End Function

        Public Shared Function CachedText112() As String
            Return If(DecodedStrings(112), Decode(112, 1284, 7))
        End Function

        Public Shared Function CachedText121() As String
            Return If(DecodedStrings(121), Decode(121, 1291, 10))
        End Function

        Public Shared Function CachedText122() As String
            Return If(DecodedStrings(122), Decode(122, 1301, 8))
        End Function

        Public Shared Function CachedText127() As String
            Return If(DecodedStrings(127), Decode(127, 1309, 5))
        End Function

        Public Shared Function CachedText128() As String
            Return If(DecodedStrings(128), Decode(128, 1314, 12))
        End Function

        Public Shared Function CachedText129() As String
            Return If(DecodedStrings(129), Decode(129, 1326, 43))
        End Function

        Public Shared Function CachedText130() As String
            Return If(DecodedStrings(130), Decode(130, 1369, 43))
        End Function

        Public Shared Function CachedText131() As String
            Return If(DecodedStrings(131), Decode(131, 1412, 16))
        End Function

        Public Shared Function CachedText132() As String
            Return If(DecodedStrings(132), Decode(132, 1428, 9))
        End Function

        Public Shared Function CachedText133() As String
            Return If(DecodedStrings(133), Decode(133, 1437, 7))
        End Function

        Public Shared Function CachedText134() As String
            Return If(DecodedStrings(134), Decode(134, 1444, 8))
        End Function

        Public Shared Function CachedText135() As String
            Return If(DecodedStrings(135), Decode(135, 1452, 7))
        End Function

        Public Shared Function CachedText136() As String
            Return If(DecodedStrings(136), Decode(136, 1459, 13))
        End Function

        Public Shared Function CachedText137() As String
            Return If(DecodedStrings(137), Decode(137, 1472, 15))
        End Function

        Public Shared Function CachedText138() As String
            Return If(DecodedStrings(138), Decode(138, 1487, 17))
        End Function

        Public Shared Function CachedText139() As String
            Return If(DecodedStrings(139), Decode(139, 1504, 15))
        End Function

        Public Shared Function CachedText140() As String
            Return If(DecodedStrings(140), Decode(140, 1519, 11))
        End Function

        Public Shared Function CachedText141() As String
            Return If(DecodedStrings(141), Decode(141, 1530, 10))
        End Function

        Public Shared Function CachedText142() As String
            Return If(DecodedStrings(142), Decode(142, 1540, 18))
        End Function

        Public Shared Function CachedText143() As String
            Return If(DecodedStrings(143), Decode(143, 1558, 9))
        End Function

        Public Shared Function CachedText144() As String
            Return If(DecodedStrings(144), Decode(144, 1567, 57))
        End Function

        Public Shared Function CachedText145() As String
            Return If(DecodedStrings(145), Decode(145, 1624, 42))
        End Function

        Public Shared Function CachedText146() As String
            Return If(DecodedStrings(146), Decode(146, 1666, 10))
        End Function

        Public Shared Function CachedText147() As String
            Return If(DecodedStrings(147), Decode(147, 1676, 8))
        End Function

        Public Shared Function CachedText148() As String
            Return If(DecodedStrings(148), Decode(148, 1684, 26))
        End Function

        Public Shared Function CachedText149() As String
            Return If(DecodedStrings(149), Decode(149, 1710, 6))
        End Function

        Public Shared Function CachedText150() As String
            Return If(DecodedStrings(150), Decode(150, 1716, 10))
        End Function

        Public Shared Function CachedText151() As String
            Return If(DecodedStrings(151), Decode(151, 1726, 14))
        End Function

        Public Shared Function CachedText152() As String
            Return If(DecodedStrings(152), Decode(152, 1740, 47))
        End Function

        Public Shared Function CachedText153() As String
            Return If(DecodedStrings(153), Decode(153, 1787, 47))
        End Function

        Public Shared Function CachedText154() As String
            Return If(DecodedStrings(154), Decode(154, 1834, 10))
        End Function

        Public Shared Function CachedText155() As String
            Return If(DecodedStrings(155), Decode(155, 1844, 5))
        End Function

        Public Shared Function CachedText156() As String
            Return If(DecodedStrings(156), Decode(156, 1849, 7))
        End Function

        Public Shared Function CachedText157() As String
            Return If(DecodedStrings(157), Decode(157, 1856, 25))
        End Function

        Public Shared Function CachedText158() As String
            Return If(DecodedStrings(158), Decode(158, 1881, 2))
        End Function

        Public Shared Function CachedText159() As String
            Return If(DecodedStrings(159), Decode(159, 1883, 26))
        End Function

        Public Shared Function CachedText160() As String
            Return If(DecodedStrings(160), Decode(160, 1909, 27))
        End Function

        Public Shared Function CachedText161() As String
            Return If(DecodedStrings(161), Decode(161, 1936, 10))
        End Function

        Public Shared Function CachedText162() As String
            Return If(DecodedStrings(162), Decode(162, 1946, 4))
        End Function

        Public Shared Function CachedText163() As String
            Return If(DecodedStrings(163), Decode(163, 1950, 66))
        End Function

        Public Shared Function CachedText164() As String
            Return If(DecodedStrings(164), Decode(164, 2016, 58))
        End Function

        Public Shared Function CachedText165() As String
            Return If(DecodedStrings(165), Decode(165, 2074, 1))
        End Function

        Public Shared Function CachedText166() As String
            Return If(DecodedStrings(166), Decode(166, 2075, 61))
        End Function

        Public Shared Function CachedText167() As String
            Return If(DecodedStrings(167), Decode(167, 2136, 47))
        End Function

        Public Shared Function CachedText168() As String
            Return If(DecodedStrings(168), Decode(168, 2183, 14))
        End Function

        Public Shared Function CachedText169() As String
            Return If(DecodedStrings(169), Decode(169, 2197, 16))
        End Function

        Public Shared Function CachedText170() As String
            Return If(DecodedStrings(170), Decode(170, 2213, 38))
        End Function

        Public Shared Function CachedText171() As String
            Return If(DecodedStrings(171), Decode(171, 2251, 6))
        End Function

        Public Shared Function CachedText172() As String
            Return If(DecodedStrings(172), Decode(172, 2257, 19))
        End Function

        Public Shared Function CachedText173() As String
            Return If(DecodedStrings(173), Decode(173, 2276, 18))
        End Function

        Public Shared Function CachedText174() As String
            Return If(DecodedStrings(174), Decode(174, 2294, 17))
        End Function

        Public Shared Function CachedText175() As String
            Return If(DecodedStrings(175), Decode(175, 2311, 12))
        End Function

        Public Shared Function CachedText176() As String
            Return If(DecodedStrings(176), Decode(176, 2323, 16))
        End Function

        Public Shared Function CachedText177() As String
            Return If(DecodedStrings(177), Decode(177, 2339, 7))
        End Function

        Public Shared Function CachedText178() As String
            Return If(DecodedStrings(178), Decode(178, 2346, 11))
        End Function

        Public Shared Function CachedText179() As String
            Return If(DecodedStrings(179), Decode(179, 2357, 24))
        End Function

        Public Shared Function CachedText180() As String
            Return If(DecodedStrings(180), Decode(180, 2381, 9))
        End Function

        Public Shared Function CachedText181() As String
            Return If(DecodedStrings(181), Decode(181, 2390, 17))
        End Function

        Public Shared Function CachedText182() As String
            Return If(DecodedStrings(182), Decode(182, 2407, 13))
        End Function

        Public Shared Function CachedText183() As String
            Return If(DecodedStrings(183), Decode(183, 2420, 6))
        End Function

        Public Shared Function CachedText184() As String
            Return If(DecodedStrings(184), Decode(184, 2426, 4))
        End Function

        Public Shared Function CachedText185() As String
            Return If(DecodedStrings(185), Decode(185, 2430, 8))
        End Function

        Public Shared Function CachedText186() As String
            Return If(DecodedStrings(186), Decode(186, 2438, 11))
        End Function

        Public Shared Function CachedText187() As String
            Return If(DecodedStrings(187), Decode(187, 2449, 11))
        End Function

        Public Shared Function CachedText188() As String
            Return If(DecodedStrings(188), Decode(188, 2460, 6))
        End Function

        Public Shared Function CachedText189() As String
            Return If(DecodedStrings(189), Decode(189, 2466, 9))
        End Function

        Public Shared Function CachedText190() As String
            Return If(DecodedStrings(190), Decode(190, 2475, 12))
        End Function

        Public Shared Function CachedText191() As String
            Return If(DecodedStrings(191), Decode(191, 2487, 7))
        End Function

        Public Shared Function CachedText192() As String
            Return If(DecodedStrings(192), Decode(192, 2494, 9))
        End Function

        Public Shared Function CachedText193() As String
            Return If(DecodedStrings(193), Decode(193, 2503, 7))
        End Function

        Public Shared Function CachedText194() As String
            Return If(DecodedStrings(194), Decode(194, 2510, 11))
        End Function

        Public Shared Function CachedText195() As String
            Return If(DecodedStrings(195), Decode(195, 2521, 15))
        End Function

        Public Shared Function CachedText196() As String
            Return If(DecodedStrings(196), Decode(196, 2536, 1))
        End Function

        Public Shared Function CachedText197() As String
            Return If(DecodedStrings(197), Decode(197, 2537, 60))
        End Function

        Public Shared Function CachedText198() As String
            Return If(DecodedStrings(198), Decode(198, 2597, 84))
        End Function

        Public Shared Function CachedText199() As String
            Return If(DecodedStrings(199), Decode(199, 2681, 20))
        End Function

        Public Shared Function CachedText200() As String
            Return If(DecodedStrings(200), Decode(200, 2701, 14))
        End Function

        Public Shared Function CachedText201() As String
            Return If(DecodedStrings(201), Decode(201, 2715, 14))
        End Function

        Public Shared Function CachedText202() As String
            Return If(DecodedStrings(202), Decode(202, 2729, 25))
        End Function

        Public Shared Function CachedText203() As String
            Return If(DecodedStrings(203), Decode(203, 2754, 10))
        End Function

        Public Shared Function CachedText204() As String
            Return If(DecodedStrings(204), Decode(204, 2764, 11))
        End Function

        Public Shared Function CachedText205() As String
            Return If(DecodedStrings(205), Decode(205, 2775, 14))
        End Function

        Public Shared Function CachedText206() As String
            Return If(DecodedStrings(206), Decode(206, 2789, 14))
        End Function

        Public Shared Function CachedText207() As String
            Return If(DecodedStrings(207), Decode(207, 2803, 11))
        End Function

        Public Shared Function CachedText208() As String
            Return If(DecodedStrings(208), Decode(208, 2814, 14))
        End Function

        Public Shared Function CachedText209() As String
            Return If(DecodedStrings(209), Decode(209, 2828, 68))
        End Function

        Public Shared Function CachedText210() As String
            Return If(DecodedStrings(210), Decode(210, 2896, 8))
        End Function

        Public Shared Function CachedText211() As String
            Return If(DecodedStrings(211), Decode(211, 2904, 14))
        End Function

        Public Shared Function CachedText212() As String
            Return If(DecodedStrings(212), Decode(212, 2918, 1))
        End Function

        Public Shared Function CachedText213() As String
            Return If(DecodedStrings(213), Decode(213, 2919, 18))
        End Function

        Public Shared Function CachedText214() As String
            Return If(DecodedStrings(214), Decode(214, 2937, 47))
        End Function

        Public Shared Function CachedText215() As String
            Return If(DecodedStrings(215), Decode(215, 2984, 48))
        End Function

        Public Shared Function CachedText219() As String
            Return If(DecodedStrings(219), Decode(219, 3032, 12))
        End Function

        Public Shared Function CachedText231() As String
            Return If(DecodedStrings(231), Decode(231, 3044, 1))
        End Function

        Public Shared Function CachedText232() As String
            Return If(DecodedStrings(232), Decode(232, 3045, 18))
        End Function

        Public Shared Function CachedText235() As String
            Return If(DecodedStrings(235), Decode(235, 3063, 13))
        End Function

        Public Shared Function CachedText238() As String
            Return If(DecodedStrings(238), Decode(238, 3076, 1))
        End Function

        Public Shared Function CachedText248() As String
            Return If(DecodedStrings(248), Decode(248, 3077, 16))
        End Function

        Public Shared Function CachedText336() As String
            Return If(DecodedStrings(336), Decode(336, 3093, 1))
        End Function

        Public Shared Function CachedText344() As String
            Return If(DecodedStrings(344), Decode(344, 3094, 7))
        End Function

        Public Shared Function CachedText346() As String
            Return If(DecodedStrings(346), Decode(346, 3101, 39))
        End Function

        Public Shared Function CachedText349() As String
            Return If(DecodedStrings(349), Decode(349, 3140, 1))
        End Function

        Public Shared Function CachedText358() As String
            Return If(DecodedStrings(358), Decode(358, 3141, 1))
        End Function

        Public Shared Function CachedText360() As String
            Return If(DecodedStrings(360), Decode(360, 3142, 8))
        End Function

        Public Shared Function CachedText361() As String
            Return If(DecodedStrings(361), Decode(361, 3150, 17))
        End Function

        Public Shared Function CachedText362() As String
            Return If(DecodedStrings(362), Decode(362, 3167, 9))
        End Function

        Public Shared Function CachedText363() As String
            Return If(DecodedStrings(363), Decode(363, 3176, 39))
        End Function

        Public Shared Function CachedText364() As String
            Return If(DecodedStrings(364), Decode(364, 3215, 13))
        End Function

        Public Shared Function CachedText365() As String
            Return If(DecodedStrings(365), Decode(365, 3228, 31))
        End Function

        Public Shared Function CachedText366() As String
            Return If(DecodedStrings(366), Decode(366, 3259, 9))
        End Function

        Public Shared Function CachedText367() As String
            Return If(DecodedStrings(367), Decode(367, 3268, 21))
        End Function

        Public Shared Function CachedText368() As String
            Return If(DecodedStrings(368), Decode(368, 3289, 14))
        End Function

        Public Shared Function CachedText369() As String
            Return If(DecodedStrings(369), Decode(369, 3303, 4))
        End Function

        Public Shared Function CachedText370() As String
            Return If(DecodedStrings(370), Decode(370, 3307, 5))
        End Function

        Public Shared Function CachedText371() As String
            Return If(DecodedStrings(371), Decode(371, 3312, 5))
        End Function

        Public Shared Function CachedText372() As String
            Return If(DecodedStrings(372), Decode(372, 3317, 4))
        End Function

        Public Shared Function CachedText373() As String
            Return If(DecodedStrings(373), Decode(373, 3321, 7))
        End Function

        Public Shared Function CachedText374() As String
            Return If(DecodedStrings(374), Decode(374, 3328, 25))
        End Function

        Public Shared Function CachedText375() As String
            Return If(DecodedStrings(375), Decode(375, 3353, 59))
        End Function

        Public Shared Function CachedText376() As String
            Return If(DecodedStrings(376), Decode(376, 3412, 29))
        End Function

        Public Shared Function CachedText377() As String
            Return If(DecodedStrings(377), Decode(377, 3441, 8))
        End Function

        Public Shared Function CachedText378() As String
            Return If(DecodedStrings(378), Decode(378, 3449, 8))
        End Function

        Public Shared Function CachedText379() As String
            Return If(DecodedStrings(379), Decode(379, 3457, 9))
        End Function

        Public Shared Function CachedText380() As String
            Return If(DecodedStrings(380), Decode(380, 3466, 29))
        End Function

        Public Shared Function CachedText381() As String
            Return If(DecodedStrings(381), Decode(381, 3495, 20))
        End Function

        Public Shared Function CachedText382() As String
            Return If(DecodedStrings(382), Decode(382, 3515, 11))
        End Function

        Public Shared Function CachedText383() As String
            Return If(DecodedStrings(383), Decode(383, 3526, 2))
        End Function

        Public Shared Function CachedText384() As String
            Return If(DecodedStrings(384), Decode(384, 3528, 66))
        End Function

        Public Shared Function CachedText385() As String
            Return If(DecodedStrings(385), Decode(385, 3594, 13))
        End Function

        Public Shared Function CachedText386() As String
            Return If(DecodedStrings(386), Decode(386, 3607, 2))
        End Function

        Public Shared Function GetString387() As String
            Return If(DecodedStrings(387), Decode(387, 3609, 29))
        End Function

        Public Shared Function GetString388() As String
            Return If(DecodedStrings(388), Decode(388, 3638, 26))
        End Function

        Public Shared Function GetString389() As String
            Return If(DecodedStrings(389), Decode(389, 3664, 20))
        End Function

        Public Shared Function GetString390() As String
            Return If(DecodedStrings(390), Decode(390, 3684, 35))
        End Function

        Public Shared Function GetString391() As String
            Return If(DecodedStrings(391), Decode(391, 3719, 19))
        End Function

        Public Shared Function GetString392() As String
            Return If(DecodedStrings(392), Decode(392, 3738, 25))
        End Function

        Public Shared Function GetString393() As String
            Return If(DecodedStrings(393), Decode(393, 3763, 35))
        End Function

        Public Shared Function GetString394() As String
            Return If(DecodedStrings(394), Decode(394, 3798, 16))
        End Function

        Public Shared Function GetString395() As String
            Return If(DecodedStrings(395), Decode(395, 3814, 26))
        End Function

        Public Shared Function GetString396() As String
            Return If(DecodedStrings(396), Decode(396, 3840, 20))
        End Function

        Public Shared Function GetString397() As String
            Return If(DecodedStrings(397), Decode(397, 3860, 46))
        End Function

        Public Shared Function GetString398() As String
            Return If(DecodedStrings(398), Decode(398, 3906, 27))
        End Function

        Public Shared Function GetString399() As String
            Return If(DecodedStrings(399), Decode(399, 3933, 23))
        End Function

        Public Shared Function GetString400() As String
            Return If(DecodedStrings(400), Decode(400, 3956, 21))
        End Function

        Public Shared Function GetString401() As String
            Return If(DecodedStrings(401), Decode(401, 3977, 15))
        End Function

        Public Shared Function GetString402() As String
            Return If(DecodedStrings(402), Decode(402, 3992, 22))
        End Function

        Public Shared Function GetString403() As String
            Return If(DecodedStrings(403), Decode(403, 4014, 13))
        End Function

        Public Shared Function GetString404() As String
            Return If(DecodedStrings(404), Decode(404, 4027, 35))
        End Function

        Public Shared Function GetString405() As String
            Return If(DecodedStrings(405), Decode(405, 4062, 6))
        End Function

        Public Shared Function GetString406() As String
            Return If(DecodedStrings(406), Decode(406, 4068, 8))
        End Function

        Public Shared Function GetString407() As String
            Return If(DecodedStrings(407), Decode(407, 4076, 7))
        End Function

        Public Shared Function GetString408() As String
            Return If(DecodedStrings(408), Decode(408, 4083, 10))
        End Function

        Public Shared Function GetString409() As String
            Return If(DecodedStrings(409), Decode(409, 4093, 7))
        End Function

        Public Shared Function GetString410() As String
            Return If(DecodedStrings(410), Decode(410, 4100, 4))
        End Function

        Public Shared Function GetString411() As String
            Return If(DecodedStrings(411), Decode(411, 4104, 9))
        End Function

        Public Shared Function GetString412() As String
            Return If(DecodedStrings(412), Decode(412, 4113, 3))
        End Function

        Public Shared Function GetString413() As String
            Return If(DecodedStrings(413), Decode(413, 4116, 12))
        End Function

        Public Shared Function GetString414() As String
            Return If(DecodedStrings(414), Decode(414, 4128, 11))
        End Function

        Public Shared Function GetString415() As String
            Return If(DecodedStrings(415), Decode(415, 4139, 52))
        End Function

        Public Shared Function GetString416() As String
            Return If(DecodedStrings(416), Decode(416, 4191, 3))
        End Function

        Public Shared Function GetString417() As String
            Return If(DecodedStrings(417), Decode(417, 4194, 50))
        End Function

        Public Shared Function GetString418() As String
            Return If(DecodedStrings(418), Decode(418, 4244, 27))
        End Function

        Public Shared Function GetString419() As String
            Return If(DecodedStrings(419), Decode(419, 4271, 32))
        End Function

        Public Shared Function GetString420() As String
            Return If(DecodedStrings(420), Decode(420, 4303, 21))
        End Function

        Public Shared Function GetString421() As String
            Return If(DecodedStrings(421), Decode(421, 4324, 32))
        End Function

        Public Shared Function GetString422() As String
            Return If(DecodedStrings(422), Decode(422, 4356, 16))
        End Function

        Public Shared Function GetString423() As String
            Return If(DecodedStrings(423), Decode(423, 4372, 4))
        End Function

        Public Shared Function GetString424() As String
            Return If(DecodedStrings(424), Decode(424, 4376, 25))
        End Function

        Public Shared Function GetString425() As String
            Return If(DecodedStrings(425), Decode(425, 4401, 19))
        End Function

        Public Shared Function GetString426() As String
            Return If(DecodedStrings(426), Decode(426, 4420, 33))
        End Function

        Public Shared Function GetString427() As String
            Return If(DecodedStrings(427), Decode(427, 4453, 11))
        End Function

        Public Shared Function GetString428() As String
            Return If(DecodedStrings(428), Decode(428, 4464, 25))
        End Function

        Public Shared Function GetString429() As String
            Return If(DecodedStrings(429), Decode(429, 4489, 10))
        End Function

        Public Shared Function GetString430() As String
            Return If(DecodedStrings(430), Decode(430, 4499, 46))
        End Function

        Public Shared Function GetString431() As String
            Return If(DecodedStrings(431), Decode(431, 4545, 23))
        End Function

        Public Shared Function GetString432() As String
            Return If(DecodedStrings(432), Decode(432, 4568, 11))
        End Function

        Public Shared Function GetString433() As String
            Return If(DecodedStrings(433), Decode(433, 4579, 14))
        End Function

        Public Shared Function GetString434() As String
            Return If(DecodedStrings(434), Decode(434, 4593, 6))
        End Function

        Public Shared Function GetString435() As String
            Return If(DecodedStrings(435), Decode(435, 4599, 10))
        End Function

        Public Shared Function GetString436() As String
            Return If(DecodedStrings(436), Decode(436, 4609, 15))
        End Function

        Public Shared Function GetString437() As String
            Return If(DecodedStrings(437), Decode(437, 4624, 26))
        End Function

        Public Shared Function GetString438() As String
            Return If(DecodedStrings(438), Decode(438, 4650, 21))
        End Function

        Public Shared Function GetString439() As String
            Return If(DecodedStrings(439), Decode(439, 4671, 31))
        End Function

        Public Shared Function GetString440() As String
            Return If(DecodedStrings(440), Decode(440, 4702, 13))
        End Function

        Public Shared Function GetString441() As String
            Return If(DecodedStrings(441), Decode(441, 4715, 24))
        End Function

        Public Shared Function GetString442() As String
            Return If(DecodedStrings(442), Decode(442, 4739, 59))
        End Function

        Public Shared Function GetString443() As String
            Return If(DecodedStrings(443), Decode(443, 4798, 59))
        End Function

        Public Shared Function GetString444() As String
            Return If(DecodedStrings(444), Decode(444, 4857, 14))
        End Function

        Public Shared Function GetString445() As String
            Return If(DecodedStrings(445), Decode(445, 4871, 3))
        End Function

        Public Shared Function GetString446() As String
            Return If(DecodedStrings(446), Decode(446, 4874, 5))
        End Function

        Public Shared Function GetString447() As String
            Return If(DecodedStrings(447), Decode(447, 4879, 74))
        End Function

        Public Shared Function GetString448() As String
            Return If(DecodedStrings(448), Decode(448, 4953, 65))
        End Function

        Public Shared Function GetString449() As String
            Return If(DecodedStrings(449), Decode(449, 5018, 71))
        End Function

        Public Shared Function GetString450() As String
            Return If(DecodedStrings(450), Decode(450, 5089, 62))
        End Function

        Public Shared Function GetString451() As String
            Return If(DecodedStrings(451), Decode(451, 5151, 67))
        End Function

        Public Shared Function GetString452() As String
            Return If(DecodedStrings(452), Decode(452, 5218, 58))
        End Function

        Public Shared Function GetString453() As String
            Return If(DecodedStrings(453), Decode(453, 5276, 46))
        End Function

        Public Shared Function GetString454() As String
            Return If(DecodedStrings(454), Decode(454, 5322, 40))
        End Function

        Public Shared Function GetString455() As String
            Return If(DecodedStrings(455), Decode(455, 5362, 9))
        End Function

        Public Shared Function GetString456() As String
            Return If(DecodedStrings(456), Decode(456, 5371, 43))
        End Function

        Public Shared Function GetString457() As String
            Return If(DecodedStrings(457), Decode(457, 5414, 93))
        End Function

        Public Shared Function GetString458() As String
            Return If(DecodedStrings(458), Decode(458, 5507, 60))
        End Function

        Public Shared Function GetString459() As String
            Return If(DecodedStrings(459), Decode(459, 5567, 7))
        End Function

        Public Shared Function GetString460() As String
            Return If(DecodedStrings(460), Decode(460, 5574, 130))
        End Function

        Public Shared Function GetString461() As String
            Return If(DecodedStrings(461), Decode(461, 5704, 51))
        End Function

        Public Shared Function GetString462() As String
            Return If(DecodedStrings(462), Decode(462, 5755, 60))
        End Function

        Public Shared Function GetString463() As String
            Return If(DecodedStrings(463), Decode(463, 5815, 91))
        End Function

        Public Shared Function GetString464() As String
            Return If(DecodedStrings(464), Decode(464, 5906, 53))
        End Function

        Public Shared Function GetString465() As String
            Return If(DecodedStrings(465), Decode(465, 5959, 60))
        End Function

        Public Shared Function GetString466() As String
            Return If(DecodedStrings(466), Decode(466, 6019, 53))
        End Function

        Public Shared Function GetString487() As String
            Return If(DecodedStrings(487), Decode(487, 6072, 101))
        End Function

        Public Shared Function GetString488() As String
            Return If(DecodedStrings(488), Decode(488, 6173, 26))
        End Function

        Public Shared Function GetString489() As String
            Return If(DecodedStrings(489), Decode(489, 6199, 86))
        End Function

        Public Shared Function GetString490() As String
            Return If(DecodedStrings(490), Decode(490, 6285, 16))
        End Function

        Public Shared Function GetString491() As String
            Return If(DecodedStrings(491), Decode(491, 6301, 16))
        End Function

        Public Shared Function GetString492() As String
            Return If(DecodedStrings(492), Decode(492, 6317, 16))
        End Function

        Public Shared Function GetString493() As String
            Return If(DecodedStrings(493), Decode(493, 6333, 16))
        End Function

        Public Shared Function GetString494() As String
            Return If(DecodedStrings(494), Decode(494, 6349, 10))
        End Function

        Public Shared Function GetString495() As String
            Return If(DecodedStrings(495), Decode(495, 6359, 20))
        End Function

        Public Shared Function GetString496() As String
            Return If(DecodedStrings(496), Decode(496, 6379, 21))
        End Function

        Public Shared Function GetString497() As String
            Return If(DecodedStrings(497), Decode(497, 6400, 42))
        End Function

        Public Shared Function GetString498() As String
            Return If(DecodedStrings(498), Decode(498, 6442, 4))
        End Function

        Public Shared Function GetString499() As String
            Return If(DecodedStrings(499), Decode(499, 6446, 44))
        End Function

        Public Shared Function GetString500() As String
            Return If(DecodedStrings(500), Decode(500, 6490, 45))
        End Function

        Public Shared Function GetString501() As String
            Return If(DecodedStrings(501), Decode(501, 6535, 6))
        End Function

        Public Shared Function GetString502() As String
            Return If(DecodedStrings(502), Decode(502, 6541, 4))
        End Function

        Public Shared Function GetString503() As String
            Return If(DecodedStrings(503), Decode(503, 6545, 10))
        End Function

        Public Shared Function GetString504() As String
            Return If(DecodedStrings(504), Decode(504, 6555, 17))
        End Function

        Public Shared Function GetString505() As String
            Return If(DecodedStrings(505), Decode(505, 6572, 1))
        End Function

        Public Shared Function GetString506() As String
            Return If(DecodedStrings(506), Decode(506, 6573, 1))
        End Function

        Public Shared Function GetString507() As String
            Return If(DecodedStrings(507), Decode(507, 6574, 15))
        End Function

        Public Shared Function GetString508() As String
            Return If(DecodedStrings(508), Decode(508, 6589, 17))
        End Function

        Public Shared Function GetString509() As String
            Return If(DecodedStrings(509), Decode(509, 6606, 15))
        End Function

        Public Shared Function GetString510() As String
            Return If(DecodedStrings(510), Decode(510, 6621, 12))
        End Function

        Public Shared Function GetString511() As String
            Return If(DecodedStrings(511), Decode(511, 6633, 11))
        End Function

        Public Shared Function GetString512() As String
            Return If(DecodedStrings(512), Decode(512, 6644, 10))
        End Function

        Public Shared Function GetString513() As String
            Return If(DecodedStrings(513), Decode(513, 6654, 13))
        End Function

        Public Shared Function GetString514() As String
            Return If(DecodedStrings(514), Decode(514, 6667, 11))
        End Function

        Public Shared Function GetString515() As String
            Return If(DecodedStrings(515), Decode(515, 6678, 11))
        End Function

        Public Shared Function GetString516() As String
            Return If(DecodedStrings(516), Decode(516, 6689, 65))
        End Function

        Public Shared Function GetString517() As String
            Return If(DecodedStrings(517), Decode(517, 6754, 29))
        End Function

        Public Shared Function GetString518() As String
            Return If(DecodedStrings(518), Decode(518, 6783, 36))
        End Function

        Public Shared Function GetString519() As String
            Return If(DecodedStrings(519), Decode(519, 6819, 28))
        End Function

        Public Shared Function GetString520() As String
            Return If(DecodedStrings(520), Decode(520, 6847, 36))
        End Function

        Public Shared Function GetString521() As String
            Return If(DecodedStrings(521), Decode(521, 6883, 28))
        End Function

        Public Shared Function GetString522() As String
            Return If(DecodedStrings(522), Decode(522, 6911, 28))
        End Function

        Public Shared Function GetString523() As String
            Return If(DecodedStrings(523), Decode(523, 6939, 36))
        End Function

        Public Shared Function GetString524() As String
            Return If(DecodedStrings(524), Decode(524, 6975, 32))
        End Function

        Public Shared Function GetString525() As String
            Return If(DecodedStrings(525), Decode(525, 7007, 24))
        End Function

        Public Shared Function GetString526() As String
            Return If(DecodedStrings(526), Decode(526, 7031, 4))
        End Function

        Public Shared Function GetString527() As String
            Return If(DecodedStrings(527), Decode(527, 7035, 25))
        End Function

        Public Shared Function GetString528() As String
            Return If(DecodedStrings(528), Decode(528, 7060, 22))
        End Function

        Public Shared Function GetString529() As String
            Return If(DecodedStrings(529), Decode(529, 7082, 21))
        End Function

        Public Shared Function GetString530() As String
            Return If(DecodedStrings(530), Decode(530, 7103, 20))
        End Function

        Public Shared Function GetString531() As String
            Return If(DecodedStrings(531), Decode(531, 7123, 21))
        End Function

        Public Shared Function GetString532() As String
            Return If(DecodedStrings(532), Decode(532, 7144, 21))
        End Function

        Public Shared Function GetString533() As String
            Return If(DecodedStrings(533), Decode(533, 7165, 23))
        End Function

        Public Shared Function GetString534() As String
            Return If(DecodedStrings(534), Decode(534, 7188, 3))
        End Function

        Public Shared Function GetString535() As String
            Return If(DecodedStrings(535), Decode(535, 7191, 28))
        End Function

        Public Shared Function GetString536() As String
            Return If(DecodedStrings(536), Decode(536, 7219, 10))
        End Function

        Public Shared Function GetString537() As String
            Return If(DecodedStrings(537), Decode(537, 7229, 28))
        End Function

        Public Shared Function GetString538() As String
            Return If(DecodedStrings(538), Decode(538, 7257, 15))
        End Function

        Public Shared Function GetString539() As String
            Return If(DecodedStrings(539), Decode(539, 7272, 1))
        End Function

        Public Shared Function GetString540() As String
            Return If(DecodedStrings(540), Decode(540, 7273, 14))
        End Function

        Public Shared Function GetString541() As String
            Return If(DecodedStrings(541), Decode(541, 7287, 32))
        End Function

        Public Shared Function GetString542() As String
            Return If(DecodedStrings(542), Decode(542, 7319, 33))
        End Function

        Public Shared Function GetString543() As String
            Return If(DecodedStrings(543), Decode(543, 7352, 22))
        End Function

        Public Shared Function GetString544() As String
            Return If(DecodedStrings(544), Decode(544, 7374, 12))
        End Function

        Public Shared Function GetString545() As String
            Return If(DecodedStrings(545), Decode(545, 7386, 30))
        End Function

        Public Shared Function GetString546() As String
            Return If(DecodedStrings(546), Decode(546, 7416, 14))
        End Function

        Public Shared Function GetString547() As String
            Return If(DecodedStrings(547), Decode(547, 7430, 32))
        End Function

        Public Shared Function GetString548() As String
            Return If(DecodedStrings(548), Decode(548, 7462, 15))
        End Function

        Public Shared Function GetString549() As String
            Return If(DecodedStrings(549), Decode(549, 7477, 33))
        End Function

        Public Shared Function GetString550() As String
            Return If(DecodedStrings(550), Decode(550, 7510, 9))
        End Function

        Public Shared Function GetString551() As String
            Return If(DecodedStrings(551), Decode(551, 7519, 27))
        End Function

        Public Shared Function GetString552() As String
            Return If(DecodedStrings(552), Decode(552, 7546, 11))
        End Function

        Public Shared Function GetString553() As String
            Return If(DecodedStrings(553), Decode(553, 7557, 29))
        End Function

        Public Shared Function GetString554() As String
            Return If(DecodedStrings(554), Decode(554, 7586, 9))
        End Function

        Public Shared Function GetString555() As String
            Return If(DecodedStrings(555), Decode(555, 7595, 27))
        End Function

        Public Shared Function GetString556() As String
            Return If(DecodedStrings(556), Decode(556, 7622, 8))
        End Function

        Public Shared Function GetString557() As String
            Return If(DecodedStrings(557), Decode(557, 7630, 26))
        End Function

        Public Shared Function GetString558() As String
            Return If(DecodedStrings(558), Decode(558, 7656, 28))
        End Function

        Public Shared Function GetString559() As String
            Return If(DecodedStrings(559), Decode(559, 7684, 27))
        End Function

        Public Shared Function GetString560() As String
            Return If(DecodedStrings(560), Decode(560, 7711, 31))
        End Function

        Public Shared Function GetString561() As String
            Return If(DecodedStrings(561), Decode(561, 7742, 34))
        End Function

        Public Shared Function GetString562() As String
            Return If(DecodedStrings(562), Decode(562, 7776, 22))
        End Function

        Public Shared Function GetString563() As String
            Return If(DecodedStrings(563), Decode(563, 7798, 2))
        End Function

        Public Shared Function GetString564() As String
            Return If(DecodedStrings(564), Decode(564, 7800, 20))
        End Function

        Public Shared Function GetString565() As String
            Return If(DecodedStrings(565), Decode(565, 7820, 27))
        End Function

        Public Shared Function GetString566() As String
            Return If(DecodedStrings(566), Decode(566, 7847, 25))
        End Function

        Public Shared Function GetString567() As String
            Return If(DecodedStrings(567), Decode(567, 7872, 30))
        End Function

        Public Shared Function GetString568() As String
            Return If(DecodedStrings(568), Decode(568, 7902, 33))
        End Function

        Public Shared Function GetString569() As String
            Return If(DecodedStrings(569), Decode(569, 7935, 32))
        End Function

        Public Shared Function GetString570() As String
            Return If(DecodedStrings(570), Decode(570, 7967, 2))
        End Function

        Public Shared Function GetString571() As String
            Return If(DecodedStrings(571), Decode(571, 7969, 2))
        End Function

        Public Shared Function GetString572() As String
            Return If(DecodedStrings(572), Decode(572, 7971, 10))
        End Function

        Public Shared Function GetString573() As String
            Return If(DecodedStrings(573), Decode(573, 7981, 1))
        End Function

        Public Shared Function GetString574() As String
            Return If(DecodedStrings(574), Decode(574, 7982, 6))
        End Function

        Public Shared Function GetString575() As String
            Return If(DecodedStrings(575), Decode(575, 7988, 55))
        End Function

        Public Shared Function GetString576() As String
            Return If(DecodedStrings(576), Decode(576, 8043, 21))
        End Function

        Public Shared Function GetString577() As String
            Return If(DecodedStrings(577), Decode(577, 8064, 12))
        End Function

        Public Shared Function GetString578() As String
            Return If(DecodedStrings(578), Decode(578, 8076, 24))
        End Function

        Public Shared Function GetString579() As String
            Return If(DecodedStrings(579), Decode(579, 8100, 9))
        End Function

        Public Shared Function GetString580() As String
            Return If(DecodedStrings(580), Decode(580, 8109, 31))
        End Function

        Public Shared Function GetString581() As String
            Return If(DecodedStrings(581), Decode(581, 8140, 30))
        End Function

        Public Shared Function GetString582() As String
            Return If(DecodedStrings(582), Decode(582, 8170, 59))
        End Function

        Public Shared Function GetString583() As String
            Return If(DecodedStrings(583), Decode(583, 8229, 11))
        End Function

        Public Shared Function GetString584() As String
            Return If(DecodedStrings(584), Decode(584, 8240, 12))
        End Function

        Public Shared Function GetString585() As String
            Return If(DecodedStrings(585), Decode(585, 8252, 9))
        End Function

        Public Shared Function GetString586() As String
            Return If(DecodedStrings(586), Decode(586, 8261, 8))
        End Function

        Public Shared Function GetString587() As String
            Return If(DecodedStrings(587), Decode(587, 8269, 5))
        End Function

        Public Shared Function GetString588() As String
            Return If(DecodedStrings(588), Decode(588, 8274, 6))
        End Function

        Public Shared Function GetString589() As String
            Return If(DecodedStrings(589), Decode(589, 8280, 10))
        End Function

        Public Shared Function GetString590() As String
            Return If(DecodedStrings(590), Decode(590, 8290, 12))
        End Function

        Public Shared Function GetString591() As String
            Return If(DecodedStrings(591), Decode(591, 8302, 9))
        End Function

        Public Shared Function GetString592() As String
            Return If(DecodedStrings(592), Decode(592, 8311, 5))
        End Function

        Public Shared Function GetString593() As String
            Return If(DecodedStrings(593), Decode(593, 8316, 5))
        End Function

        Public Shared Function GetString594() As String
            Return If(DecodedStrings(594), Decode(594, 8321, 8))
        End Function

        Public Shared Function GetString595() As String
            Return If(DecodedStrings(595), Decode(595, 8329, 13))
        End Function

        Public Shared Function GetString596() As String
            Return If(DecodedStrings(596), Decode(596, 8342, 11))
        End Function

        Public Shared Function GetString597() As String
            Return If(DecodedStrings(597), Decode(597, 8353, 15))
        End Function

        Public Shared Function GetString598() As String
            Return If(DecodedStrings(598), Decode(598, 8368, 12))
        End Function

        Public Shared Function GetString599() As String
            Return If(DecodedStrings(599), Decode(599, 8380, 6))
        End Function

        Public Shared Function GetString600() As String
            Return If(DecodedStrings(600), Decode(600, 8386, 16))
        End Function

        Public Shared Function GetString601() As String
            Return If(DecodedStrings(601), Decode(601, 8402, 4))
        End Function

        Public Shared Function GetString602() As String
            Return If(DecodedStrings(602), Decode(602, 8406, 51))
        End Function

        Public Shared Function GetString603() As String
            Return If(DecodedStrings(603), Decode(603, 8457, 49))
        End Function

        Public Shared Function GetString604() As String
            Return If(DecodedStrings(604), Decode(604, 8506, 44))
        End Function

        Public Shared Function GetString605() As String
            Return If(DecodedStrings(605), Decode(605, 8550, 15))
        End Function

        Public Shared Function GetString606() As String
            Return If(DecodedStrings(606), Decode(606, 8565, 63))
        End Function

        Public Shared Function GetString607() As String
            Return If(DecodedStrings(607), Decode(607, 8628, 45))
        End Function

        Public Shared Function GetString608() As String
            Return If(DecodedStrings(608), Decode(608, 8673, 48))
        End Function

        Public Shared Function GetString609() As String
            Return If(DecodedStrings(609), Decode(609, 8721, 7))
        End Function

        Public Shared Function GetString610() As String
            Return If(DecodedStrings(610), Decode(610, 8728, 4))
        End Function

        Public Shared Function GetString611() As String
            Return If(DecodedStrings(611), Decode(611, 8732, 38))
        End Function

        Public Shared Function GetString666() As String
            Return If(DecodedStrings(666), Decode(666, 8770, 78))
        End Function

        Public Shared Function GetString667() As String
            Return If(DecodedStrings(667), Decode(667, 8848, 7))
        End Function

        Public Shared Function GetString668() As String
            Return If(DecodedStrings(668), Decode(668, 8855, 11))
        End Function

        Public Shared Function GetString669() As String
            Return If(DecodedStrings(669), Decode(669, 8866, 14))
        End Function

        Public Shared Function GetString670() As String
            Return If(DecodedStrings(670), Decode(670, 8880, 14))
        End Function

        Public Shared Function GetString671() As String
            Return If(DecodedStrings(671), Decode(671, 8894, 36))
        End Function

        Public Shared Function GetString672() As String
            Return If(DecodedStrings(672), Decode(672, 8930, 10))
        End Function

        Public Shared Function GetString673() As String
            Return If(DecodedStrings(673), Decode(673, 8940, 9))
        End Function

        Public Shared Function GetString674() As String
            Return If(DecodedStrings(674), Decode(674, 8949, 14))
        End Function

        Public Shared Function GetString675() As String
            Return If(DecodedStrings(675), Decode(675, 8963, 9))
        End Function

        Public Shared Function GetString676() As String
            Return If(DecodedStrings(676), Decode(676, 8972, 4))
        End Function

        Public Shared Function GetString677() As String
            Return If(DecodedStrings(677), Decode(677, 8976, 4))
        End Function

        Public Shared Function GetString678() As String
            Return If(DecodedStrings(678), Decode(678, 8980, 5))
        End Function

        Public Shared Function GetString679() As String
            Return If(DecodedStrings(679), Decode(679, 8985, 11))
        End Function

        Public Shared Function GetString680() As String
            Return If(DecodedStrings(680), Decode(680, 8996, 11))
        End Function

        Public Shared Function GetString681() As String
            Return If(DecodedStrings(681), Decode(681, 9007, 11))
        End Function

        Public Shared Function GetString682() As String
            Return If(DecodedStrings(682), Decode(682, 9018, 11))
        End Function

        Public Shared Function GetString683() As String
            Return If(DecodedStrings(683), Decode(683, 9029, 5))
        End Function

        Public Shared Function GetString684() As String
            Return If(DecodedStrings(684), Decode(684, 9034, 4))
        End Function

        Public Shared Function GetString685() As String
            Return If(DecodedStrings(685), Decode(685, 9038, 7))
        End Function

        Public Shared Function GetString686() As String
            Return If(DecodedStrings(686), Decode(686, 9045, 13))
        End Function

        Public Shared Function GetString687() As String
            Return If(DecodedStrings(687), Decode(687, 9058, 9))
        End Function

        Public Shared Function GetString688() As String
            Return If(DecodedStrings(688), Decode(688, 9067, 16))
        End Function

        Public Shared Function GetString689() As String
            Return If(DecodedStrings(689), Decode(689, 9083, 34))
        End Function

        Public Shared Function GetString690() As String
            Return If(DecodedStrings(690), Decode(690, 9117, 112))
        End Function

        Public Shared Function GetString691() As String
            Return If(DecodedStrings(691), Decode(691, 9229, 19))
        End Function

        Public Shared Function GetString692() As String
            Return If(DecodedStrings(692), Decode(692, 9248, 63))
        End Function

        Public Shared Function GetString693() As String
            Return If(DecodedStrings(693), Decode(693, 9311, 19))
        End Function

        Public Shared Function GetString694() As String
            Return If(DecodedStrings(694), Decode(694, 9330, 72))
        End Function

        Public Shared Function GetString695() As String
            Return If(DecodedStrings(695), Decode(695, 9402, 5))
        End Function

        Public Shared Function GetString696() As String
            Return If(DecodedStrings(696), Decode(696, 9407, 20))
        End Function

        Public Shared Function GetString697() As String
            Return If(DecodedStrings(697), Decode(697, 9427, 32))
        End Function

        Public Shared Function GetString698() As String
            Return If(DecodedStrings(698), Decode(698, 9459, 35))
        End Function

        Public Shared Function GetString699() As String
            Return If(DecodedStrings(699), Decode(699, 9494, 26))
        End Function

        Public Shared Function GetString700() As String
            Return If(DecodedStrings(700), Decode(700, 9520, 40))
        End Function

        Public Shared Function GetString701() As String
            Return If(DecodedStrings(701), Decode(701, 9560, 7))
        End Function

        Public Shared Function GetString702() As String
            Return If(DecodedStrings(702), Decode(702, 9567, 29))
        End Function

        Public Shared Function GetString703() As String
            Return If(DecodedStrings(703), Decode(703, 9596, 53))
        End Function

        Public Shared Function GetString704() As String
            Return If(DecodedStrings(704), Decode(704, 9649, 46))
        End Function

        Public Shared Function GetString705() As String
            Return If(DecodedStrings(705), Decode(705, 9695, 11))
        End Function

        Public Shared Function GetString706() As String
            Return If(DecodedStrings(706), Decode(706, 9706, 43))
        End Function

        Public Shared Function GetString707() As String
            Return If(DecodedStrings(707), Decode(707, 9749, 48))
        End Function

        Public Shared Function GetString708() As String
            Return If(DecodedStrings(708), Decode(708, 9797, 10))
        End Function

        Public Shared Function GetString709() As String
            Return If(DecodedStrings(709), Decode(709, 9807, 42))
        End Function

        Public Shared Function GetString710() As String
            Return If(DecodedStrings(710), Decode(710, 9849, 47))
        End Function

        Public Shared Function GetString711() As String
            Return If(DecodedStrings(711), Decode(711, 9896, 10))
        End Function

        Public Shared Function GetString712() As String
            Return If(DecodedStrings(712), Decode(712, 9906, 42))
        End Function

        Public Shared Function GetString713() As String
            Return If(DecodedStrings(713), Decode(713, 9948, 47))
        End Function

        Public Shared Function GetString714() As String
            Return If(DecodedStrings(714), Decode(714, 9995, 44))
        End Function

        Public Shared Function GetString715() As String
            Return If(DecodedStrings(715), Decode(715, 10039, 48))
        End Function

        Public Shared Function GetString716() As String
            Return If(DecodedStrings(716), Decode(716, 10087, 43))
        End Function

        Public Shared Function GetString717() As String
            Return If(DecodedStrings(717), Decode(717, 10130, 48))
        End Function

        Public Shared Function GetString718() As String
            Return If(DecodedStrings(718), Decode(718, 10178, 45))
        End Function

        Public Shared Function GetString719() As String
            Return If(DecodedStrings(719), Decode(719, 10223, 47))
        End Function

        Public Shared Function GetString720() As String
            Return If(DecodedStrings(720), Decode(720, 10270, 52))
        End Function

        Public Shared Function GetString721() As String
            Return If(DecodedStrings(721), Decode(721, 10322, 54))
        End Function

        Public Shared Function GetString722() As String
            Return If(DecodedStrings(722), Decode(722, 10376, 52))
        End Function

        Public Shared Function GetString723() As String
            Return If(DecodedStrings(723), Decode(723, 10428, 54))
        End Function

        Public Shared Function GetString724() As String
            Return If(DecodedStrings(724), Decode(724, 10482, 47))
        End Function

        Public Shared Function GetString725() As String
            Return If(DecodedStrings(725), Decode(725, 10529, 56))
        End Function

        Public Shared Function GetString726() As String
            Return If(DecodedStrings(726), Decode(726, 10585, 34))
        End Function

        Public Shared Function GetString727() As String
            Return If(DecodedStrings(727), Decode(727, 10619, 8))
        End Function

        Public Shared Function GetString728() As String
            Return If(DecodedStrings(728), Decode(728, 10627, 16))
        End Function

        Public Shared Function GetString729() As String
            Return If(DecodedStrings(729), Decode(729, 10643, 1))
        End Function

        Public Shared Function GetString730() As String
            Return If(DecodedStrings(730), Decode(730, 10644, 7))
        End Function

        Public Shared Function GetString731() As String
            Return If(DecodedStrings(731), Decode(731, 10651, 7))
        End Function

        Public Shared Function GetString732() As String
            Return If(DecodedStrings(732), Decode(732, 10658, 9))
        End Function

        Public Shared Function GetString733() As String
            Return If(DecodedStrings(733), Decode(733, 10667, 4))
        End Function

        Public Shared Function GetString734() As String
            Return If(DecodedStrings(734), Decode(734, 10671, 7))
        End Function

        Public Shared Function GetString735() As String
            Return If(DecodedStrings(735), Decode(735, 10678, 10))
        End Function

        Public Shared Function GetString736() As String
            Return If(DecodedStrings(736), Decode(736, 10688, 7))
        End Function

        Public Shared Function GetString737() As String
            Return If(DecodedStrings(737), Decode(737, 10695, 8))
        End Function

        Public Shared Function GetString738() As String
            Return If(DecodedStrings(738), Decode(738, 10703, 21))
        End Function

        Public Shared Function GetString739() As String
            Return If(DecodedStrings(739), Decode(739, 10724, 13))
        End Function

        Public Shared Function GetString740() As String
            Return If(DecodedStrings(740), Decode(740, 10737, 13))
        End Function

        Public Shared Function GetString741() As String
            Return If(DecodedStrings(741), Decode(741, 10750, 14))
        End Function

        Public Shared Function GetString742() As String
            Return If(DecodedStrings(742), Decode(742, 10764, 13))
        End Function

        Public Shared Function GetString743() As String
            Return If(DecodedStrings(743), Decode(743, 10777, 14))
        End Function

        Public Shared Function GetString744() As String
            Return If(DecodedStrings(744), Decode(744, 10791, 14))
        End Function

        Public Shared Function GetString745() As String
            Return If(DecodedStrings(745), Decode(745, 10805, 13))
        End Function

        Public Shared Function GetString746() As String
            Return If(DecodedStrings(746), Decode(746, 10818, 13))
        End Function

        Public Shared Function GetString747() As String
            Return If(DecodedStrings(747), Decode(747, 10831, 13))
        End Function

        Public Shared Function GetString748() As String
            Return If(DecodedStrings(748), Decode(748, 10844, 13))
        End Function

        Public Shared Function GetString749() As String
            Return If(DecodedStrings(749), Decode(749, 10857, 13))
        End Function

        Public Shared Function GetString750() As String
            Return If(DecodedStrings(750), Decode(750, 10870, 14))
        End Function

        Public Shared Function GetString751() As String
            Return If(DecodedStrings(751), Decode(751, 10884, 14))
        End Function

        Public Shared Function GetString752() As String
            Return If(DecodedStrings(752), Decode(752, 10898, 14))
        End Function

        Public Shared Function GetString753() As String
            Return If(DecodedStrings(753), Decode(753, 10912, 14))
        End Function

        Public Shared Function GetString754() As String
            Return If(DecodedStrings(754), Decode(754, 10926, 14))
        End Function

        Public Shared Function GetString755() As String
            Return If(DecodedStrings(755), Decode(755, 10940, 14))
        End Function

        Public Shared Function GetString756() As String
            Return If(DecodedStrings(756), Decode(756, 10954, 14))
        End Function

        Public Shared Function GetString757() As String
            Return If(DecodedStrings(757), Decode(757, 10968, 13))
        End Function

        Public Shared Function GetString758() As String
            Return If(DecodedStrings(758), Decode(758, 10981, 9))
        End Function

        Public Shared Function GetString759() As String
            Return If(DecodedStrings(759), Decode(759, 10990, 8))
        End Function

        Public Shared Function GetString760() As String
            Return If(DecodedStrings(760), Decode(760, 10998, 13))
        End Function

        Public Shared Function GetString761() As String
            Return If(DecodedStrings(761), Decode(761, 11011, 20))
        End Function

        Public Shared Function GetString762() As String
            Return If(DecodedStrings(762), Decode(762, 11031, 38))
        End Function

        Public Shared Function GetString763() As String
            Return If(DecodedStrings(763), Decode(763, 11069, 26))
        End Function

        Public Shared Function GetString764() As String
            Return If(DecodedStrings(764), Decode(764, 11095, 36))
        End Function

        Public Shared Function GetString765() As String
            Return If(DecodedStrings(765), Decode(765, 11131, 45))
        End Function

        Public Shared Function GetString766() As String
            Return If(DecodedStrings(766), Decode(766, 11176, 26))
        End Function

        Public Shared Function GetString767() As String
            Return If(DecodedStrings(767), Decode(767, 11202, 38))
        End Function

        Public Shared Function GetString768() As String
            Return If(DecodedStrings(768), Decode(768, 11240, 7))
        End Function

        Public Shared Function GetString769() As String
            Return If(DecodedStrings(769), Decode(769, 11247, 8))
        End Function

        Public Shared Function GetString770() As String
            Return If(DecodedStrings(770), Decode(770, 11255, 7))
        End Function

        Public Shared Function GetString771() As String
            Return If(DecodedStrings(771), Decode(771, 11262, 8))
        End Function

        Public Shared Function CachedString772() As String
            Return If(DecodedStrings(772), Decode(772, 11270, 7))
        End Function

        Public Shared Function CachedString773() As String
            Return If(DecodedStrings(773), Decode(773, 11277, 34))
        End Function

        Public Shared Function CachedString774() As String
            Return If(DecodedStrings(774), Decode(774, 11311, 243))
        End Function

        Public Shared Function CachedString775() As String
            Return If(DecodedStrings(775), Decode(775, 11554, 47))
        End Function

        Public Shared Function CachedString776() As String
            Return If(DecodedStrings(776), Decode(776, 11601, 38))
        End Function

        Public Shared Function CachedString777() As String
            Return If(DecodedStrings(777), Decode(777, 11639, 42))
        End Function

        Public Shared Function CachedString1142() As String
            Return If(DecodedStrings(1142), Decode(1142, 11681, 21))
        End Function

        Shared Sub New()
            DecodedStrings = New String(1142) {}
            EncodedData = New Byte() {229, 219, 205, 199, 231, 203, 224, 194, 197, 202, 206, 213, 212, 210, 193, 234, 202, 222, 214, 240, 218, 237, 217, 206, _
                221, 198, 194, 210, 211, 204, 198, 208, 249, 228, 253, 251, 237, 234, 241, 204, 242, 243, 236, 232, 229, 230, 240, 236, _
                245, 245, 203, 252, 236, 233, 245, 254, 247, 224, 197, 226, 243, 229, 221, 241, 139, 136, 139, 140, 157, 156, 179, 153, _
                141, 136, 133, 143, 169, 151, 129, 139, 179, 159, 170, 156, 154, 150, 142, 152, 145, 135, 165, 131, 159, 146, 153, 148, _
                163, 167, 169, 173, 163, 166, 162, 152, 177, 166, 178, 147, 163, 179, 177, 183, 180, 142, 170, 181, 154, 186, 186, 188, _
                167, 191, 164, 146, 163, 187, 160, 160, 88, 78, 110, 70, 92, 72, 67, 89, 114, 66, 83, 82, 81, 72, 86, 65, _
                20, 90, 75, 73, 70, 111, 93, 78, 65, 68, 95, 67, 82, 117, 88, 84, 105, 96, 68, 96, 125, 123, 75, 97, _
                109, 97, 97, 109, 82, 111, 97, 37, 104, 126, 105, 108, 123, 108, 104, 61, 113, 124, 126, 101, 119, 126, 122, 102, _
                74, 10, 72, 31, 15, 3, 25, 8, 66, 23, 8, 0, 18, 71, 13, 22, 90, 21, 23, 13, 94, 30, 16, 17, _
                29, 4, 21, 21, 88, 53, 24, 20, 41, 32, 4, 32, 61, 59, 14, 44, 49, 42, 35, 18, 3, 11, 1, 6, _
                14, 123, 44, 119, 17, 45, 53, 58, 59, 61, 124, 113, 34, 121, 0, 39, 203, 197, 219, 197, 207, 219, 197, 194, _
                204, 131, 230, 243, 233, 234, 132, 241, 200, 218, 214, 202, 210, 222, 200, 212, 221, 221, 195, 145, 194, 151, 227, 253, _
                207, 217, 205, 169, 250, 161, 205, 255, 231, 226, 160, 188, 166, 160, 200, 234, 253, 242, 246, 190, 190, 222, 210, 217, _
                178, 231, 190, 221, 247, 249, 243, 224, 139, 140, 141, 160, 138, 207, 209, 205, 197, 152, 208, 156, 193, 199, 165, 171, _
                190, 219, 140, 215, 170, 141, 157, 147, 129, 159, 145, 133, 159, 152, 154, 213, 246, 245, 232, 238, 233, 128, 190, 164, _
                165, 170, 174, 177, 170, 166, 167, 160, 178, 180, 180, 189, 187, 173, 136, 175, 179, 189, 163, 189, 183, 163, 189, 186, _
                68, 120, 109, 101, 107, 108, 120, 13, 86, 13, 116, 83, 71, 73, 87, 73, 91, 79, 81, 86, 80, 31, 122, 111, _
                125, 126, 16, 101, 68, 86, 90, 70, 102, 106, 124, 96, 97, 97, 127, 45, 118, 35, 87, 73, 67, 85, 65, 37, _
                110, 53, 89, 107, 123, 126, 60, 32, 50, 52, 93, 116, 101, 100, 117, 114, 15, 24, 79, 73, 47, 33, 40, 77, _
                22, 77, 44, 0, 8, 0, 17, 4, 29, 30, 49, 29, 94, 66, 92, 90, 9, 67, 13, 86, 86, 54, 58, 49, _
                106, 63, 102, 6, 60, 38, 43, 36, 44, 99, 125, 97, 97, 60, 117, 56, 125, 123, 25, 23, 26, 127, 40, 115, _
                6, 33, 49, 63, 37, 59, 53, 33, 195, 196, 198, 137, 146, 145, 140, 138, 133, 230, 205, 192, 207, 203, 199, 208, _
                201, 207, 215, 212, 145, 217, 221, 203, 219, 208, 223, 223, 152, 199, 218, 210, 182, 231, 225, 231, 229, 175, 254, 232, _
                238, 190, 162, 242, 238, 232, 246, 241, 249, 238, 236, 185, 247, 252, 243, 243, 176, 179, 228, 232, 230, 242, 169, 183, _
                131, 134, 137, 142, 139, 192, 156, 131, 133, 193, 192, 137, 148, 130, 130, 216, 216, 152, 141, 138, 138, 144, 145, 210, _
                148, 146, 134, 152, 149, 152, 154, 219, 186, 165, 175, 235, 238, 224, 242, 241, 174, 170, 174, 170, 230, 181, 161, 169, _
                231, 249, 177, 186, 177, 177, 254, 253, 166, 170, 160, 180, 235, 245, 189, 184, 75, 76, 77, 6, 94, 65, 75, 15, _
                2, 75, 82, 68, 64, 26, 6, 70, 79, 72, 76, 86, 83, 16, 90, 92, 68, 90, 83, 94, 88, 25, 68, 91, _
                109, 41, 40, 38, 48, 51, 96, 100, 108, 104, 32, 115, 99, 107, 57, 39, 105, 115, 119, 107, 106, 124, 105, 105, _
                50, 122, 115, 126, 120, 53, 52, 97, 19, 27, 13, 84, 76, 6, 1, 12, 5, 6, 79, 25, 75, 14, 7, 10, _
                20, 89, 88, 17, 12, 26, 26, 64, 80, 21, 17, 7, 31, 20, 27, 27, 100, 34, 43, 38, 108, 111, 99, 115, _
                126, 47, 41, 47, 45, 103, 54, 32, 54, 102, 122, 48, 61, 48, 50, 127, 114, 39, 41, 33, 51, 106, 118, 60, _
                199, 202, 207, 204, 129, 215, 129, 196, 193, 204, 206, 131, 134, 207, 214, 192, 220, 134, 154, 223, 223, 201, 213, 222, _
                221, 221, 158, 216, 213, 216, 150, 149, 165, 181, 235, 252, 253, 251, 227, 224, 173, 239, 239, 230, 239, 233, 170, 230, _
                233, 232, 164, 245, 247, 241, 247, 189, 224, 246, 252, 172, 180, 228, 224, 236, 134, 142, 155, 129, 139, 138, 152, 207, _
                194, 151, 153, 145, 131, 218, 198, 145, 159, 131, 140, 214, 157, 140, 143, 223, 210, 155, 130, 148, 144, 202, 214, 150, _
                191, 184, 188, 166, 163, 224, 160, 162, 165, 170, 174, 239, 165, 180, 183, 231, 250, 244, 230, 186, 171, 172, 168, 178, _
                191, 252, 179, 164, 165, 163, 187, 184, 4, 72, 91, 90, 18, 67, 69, 67, 73, 3, 82, 68, 74, 26, 6, 86, _
                78, 66, 84, 92, 77, 87, 89, 88, 70, 17, 16, 69, 79, 71, 81, 8, 40, 127, 109, 113, 122, 32, 111, 126, _
                113, 33, 32, 105, 116, 98, 98, 56, 56, 120, 109, 106, 106, 112, 113, 50, 113, 102, 99, 101, 121, 122, 58, 118, _
                25, 24, 74, 73, 65, 81, 15, 24, 17, 23, 15, 12, 73, 1, 5, 19, 19, 24, 23, 23, 80, 22, 31, 18, _
                78, 31, 25, 31, 29, 87, 6, 16, 38, 118, 106, 58, 38, 32, 62, 57, 33, 54, 52, 97, 47, 36, 43, 43, _
                120, 123, 44, 32, 46, 58, 97, 127, 59, 62, 49, 54, 51, 120, 44, 120, 195, 200, 199, 199, 140, 143, 196, 223, _
                199, 197, 157, 131, 197, 210, 215, 209, 213, 214, 151, 223, 223, 201, 213, 222, 221, 221, 158, 216, 213, 216, 150, 149, _
                165, 181, 180, 229, 231, 225, 231, 173, 240, 230, 236, 188, 164, 238, 231, 234, 244, 185, 184, 237, 231, 239, 249, 160, _
                176, 250, 253, 240, 241, 242, 187, 237, 199, 130, 139, 134, 128, 205, 204, 133, 144, 134, 134, 220, 196, 132, 145, 150, _
                142, 148, 149, 214, 152, 158, 138, 148, 145, 156, 158, 223, 159, 148, 155, 215, 234, 228, 246, 170, 189, 188, 227, 161, _
                173, 164, 169, 175, 236, 233, 167, 182, 169, 231, 180, 176, 176, 180, 252, 175, 183, 191, 237, 243, 165, 163, 173, 185, _
                79, 88, 64, 76, 75, 91, 14, 13, 86, 90, 80, 68, 27, 5, 80, 64, 66, 79, 23, 90, 77, 76, 30, 29, _
                90, 65, 85, 87, 11, 21, 87, 70, 121, 36, 100, 102, 105, 102, 98, 34, 32, 35, 47, 63, 101, 114, 119, 113, _
                117, 118, 55, 122, 109, 108, 54, 51, 113, 96, 99, 45, 122, 126, 122, 126, 74, 25, 13, 5, 83, 77, 31, 25, _
                27, 15, 5, 18, 14, 2, 1, 17, 88, 91, 12, 0, 14, 26, 65, 95, 6, 22, 8, 5, 89, 20, 7, 6, _
                104, 107, 32, 59, 43, 41, 113, 111, 33, 54, 51, 53, 41, 42, 107, 38, 41, 40, 119, 123, 126, 112, 98, 35, _
                125, 63, 63, 54, 63, 57, 101, 123, 203, 216, 216, 209, 234, 202, 223, 206, 208, 202, 208, 213, 195, 223, 208, 138, _
                202, 215, 217, 208, 208, 234, 207, 216, 192, 253, 209, 220, 211, 251, 219, 210, 227, 229, 205, 251, 252, 224, 254, 192, _
                231, 240, 243, 224, 225, 226, 208, 237, 255, 187, 249, 250, 253, 240, 233, 243, 230, 179, 249, 226, 182, 251, 251, 246, _
                129, 142, 140, 201, 129, 154, 152, 195, 194, 183, 146, 152, 198, 134, 131, 132, 147, 149, 216, 149, 159, 139, 153, 143, _
                220, 167, 152, 148, 214, 130, 135, 144, 184, 235, 166, 168, 163, 170, 236, 162, 176, 227, 180, 169, 163, 231, 180, 164, _
                169, 168, 175, 182, 172, 187, 252, 180, 161, 243, 190, 190, 162, 247, 162, 180, 70, 66, 76, 7, 107, 87, 79, 72, _
                82, 87, 73, 78, 72, 106, 65, 86, 73, 90, 95, 92, 119, 111, 125, 89, 86, 65, 85, 66, 69, 117, 70, 90, _
                125, 120, 109, 123, 66, 110, 98, 106, 119, 98, 103, 100, 85, 114, 103, 102, 127, 104, 107, 85, 113, 120, 117, 115, _
                94, 124, 119, 78, 69, 118, 98, 112, 37, 27, 13, 7, 39, 11, 32, 2, 5, 10, 14, 53, 3, 31, 16, 36, _
                22, 23, 23, 14, 44, 26, 27, 20, 1, 7, 2, 16, 2, 30, 27, 27, 24, 46, 47, 32, 61, 59, 62, 44, _
                54, 42, 47, 47, 19, 53, 40, 122, 8, 62, 44, 44, 44, 49, 9, 47, 62, 110, 60, 62, 53, 54, 56, 57, _
                197, 204, 193, 199, 225, 223, 201, 195, 235, 199, 225, 212, 210, 200, 246, 192, 222, 210, 202, 220, 221, 203, 240, 249, _
                243, 227, 252, 222, 209, 222, 218, 224, 249, 238, 250, 250, 174, 224, 234, 173, 246, 235, 229, 161, 245, 238, 227, 235, _
                183, 242, 246, 185, 238, 237, 243, 235, 251, 247, 245, 227, 182, 228, 253, 242, 132, 203, 129, 135, 206, 155, 132, 159, _
                141, 150, 135, 137, 198, 142, 144, 150, 218, 153, 141, 141, 138, 144, 146, 211, 140, 220, 156, 158, 145, 158, 154, 196, _
                228, 170, 187, 185, 182, 240, 158, 168, 182, 182, 178, 175, 147, 181, 168, 248, 161, 235, 165, 255, 140, 186, 177, 184, _
                191, 177, 181, 163, 155, 178, 233, 174, 27, 86, 122, 76, 93, 90, 64, 89, 97, 76, 68, 68, 111, 119, 104, 74, _
                89, 80, 93, 93, 113, 125, 110, 116, 100, 122, 113, 31, 101, 82, 87, 64, 120, 98, 124, 112, 32, 70, 92, 65, _
                109, 96, 107, 110, 115, 115, 87, 108, 125, 117, 81, 119, 76, 122, 113, 120, 127, 113, 117, 99, 91, 114, 82, 122, _
                24, 12, 7, 29, 62, 14, 31, 30, 21, 12, 18, 5, 50, 15, 13, 22, 90, 14, 11, 28, 12, 95, 17, 28, _
                11, 83, 30, 30, 2, 87, 7, 28, 45, 37, 104, 32, 32, 111, 42, 63, 45, 46, 96, 53, 46, 46, 55, 101, _
                19, 11, 120, 56, 58, 59, 46, 56, 33, 32, 126, 5, 62, 62, 39, 117, 223, 216, 205, 219, 142, 198, 223, 141, _
                206, 204, 195, 202, 195, 195, 138, 133, 249, 212, 214, 205, 223, 220, 200, 157, 198, 219, 213, 145, 215, 211, 217, 220, _
                228, 226, 251, 253, 252, 238, 248, 226, 240, 173, 200, 224, 245, 203, 237, 230, 255, 245, 235, 252, 200, 254, 240, 244, _
                246, 246, 232, 225, 255, 229, 241, 241, 190, 131, 141, 201, 130, 134, 143, 136, 140, 144, 133, 193, 142, 134, 151, 197, _
                159, 131, 136, 144, 140, 154, 152, 199, 210, 254, 250, 165, 158, 146, 212, 153, 163, 168, 173, 167, 189, 170, 236, 164, _
                177, 227, 174, 174, 178, 231, 178, 164, 182, 178, 188, 227, 254, 255, 159, 178, 188, 167, 177, 178, 162, 247, 160, 189, _
                79, 11, 73, 77, 67, 70, 66, 68, 81, 87, 82, 64, 82, 72, 86, 11, 115, 85, 81, 77, 125, 83, 85, 88, _
                92, 71, 68, 67, 67, 82, 113, 91, 126, 110, 122, 41, 122, 103, 105, 45, 97, 118, 114, 115, 99, 105, 112, 37, _
                106, 122, 107, 106, 105, 112, 110, 121, 62, 51, 100, 121, 115, 55, 122, 112, 29, 75, 24, 8, 29, 28, 27, 2, _
                16, 7, 64, 0, 8, 3, 68, 12, 14, 8, 88, 26, 17, 17, 26, 20, 0, 30, 17, 5, 31, 24, 26, 91, _
                31, 27, 12, 8, 26, 10, 108, 12, 49, 51, 14, 36, 50, 18, 55, 32, 40, 40, 120, 10, 27, 11, 124, 16, _
                39, 32, 36, 18, 62, 54, 58, 50, 207, 251, 201, 218, 221, 216, 195, 223, 198, 131, 157, 129, 150, 135, 243, 237, _
                255, 233, 253, 153, 247, 219, 156, 128, 146, 148, 151, 229, 222, 210, 148, 219, 239, 252, 168, 249, 239, 252, 255, 250, _
                237, 241, 228, 161, 235, 242, 247, 241, 186, 249, 253, 185, 250, 246, 250, 251, 247, 225, 245, 255, 226, 183, 242, 231, _
                133, 134, 200, 157, 134, 138, 204, 142, 151, 145, 146, 132, 136, 147, 196, 149, 155, 136, 139, 142, 145, 141, 152, 211, _
                166, 155, 149, 209, 134, 150, 135, 134, 189, 164, 186, 173, 238, 174, 162, 169, 226, 170, 180, 178, 230, 164, 171, 171, _
                188, 178, 170, 180, 191, 171, 181, 178, 188, 243, 180, 190, 246, 185, 187, 161, 10, 70, 73, 93, 77, 71, 2, 97, _
                75, 64, 69, 79, 85, 66, 105, 68, 84, 90, 95, 92, 76, 106, 79, 88, 64, 127, 89, 92, 95, 67, 102, 80, _
                107, 104, 96, 108, 106, 91, 100, 104, 34, 111, 105, 98, 99, 105, 119, 96, 58, 127, 119, 124, 109, 63, 114, 114, _
                102, 51, 113, 125, 122, 120, 99, 53, 7, 4, 26, 12, 78, 26, 31, 8, 16, 16, 78, 52, 21, 2, 22, 44, _
                30, 40, 29, 26, 11, 13, 21, 9, 11, 44, 37, 31, 26, 24, 23, 30, 31, 56, 45, 59, 3, 58, 63, 57, _
                1, 43, 33, 47, 33, 34, 20, 36, 41, 40, 47, 54, 44, 59, 15, 56, 33, 32, 57, 62, 56, 27, 59, 50, _
                250, 217, 199, 202, 203, 220, 223, 254, 199, 208, 211, 200, 201, 201, 232, 202, 221, 242, 220, 236, 205, 218, 206, 243, _
                211, 222, 213, 145, 139, 151, 147, 206, 186, 246, 175, 203, 239, 236, 231, 232, 236, 231, 208, 243, 233, 237, 225, 230, _
                238, 213, 249, 244, 251, 203, 244, 248, 178, 224, 245, 226, 229, 254, 251, 251, 202, 135, 135, 142, 206, 159, 158, 130, _
                129, 134, 147, 146, 198, 199, 130, 132, 147, 151, 157, 157, 196, 223, 189, 141, 130, 159, 153, 146, 151, 131, 157, 154, _
                164, 136, 167, 166, 165, 166, 169, 227, 141, 129, 146, 136, 144, 142, 133, 235, 155, 174, 172, 177, 159, 169, 189, 169, _
                179, 161, 158, 176, 187, 178, 154, 188, 73, 64, 102, 72, 67, 74, 124, 69, 77, 77, 69, 111, 83, 74, 70, 64, _
                72, 107, 74, 86, 88, 86, 80, 88, 124, 82, 93, 84, 100, 88, 88, 80, 67, 111, 90, 108, 104, 106, 126, 104, _
                108, 96, 101, 82, 115, 101, 86, 96, 124, 126, 106, 124, 112, 124, 121, 78, 103, 97, 94, 112, 123, 114, 87, 96, _
                6, 31, 29, 27, 11, 38, 8, 36, 50, 36, 18, 14, 19, 23, 55, 0, 14, 43, 25, 10, 13, 8, 19, 15, _
                22, 48, 31, 31, 16, 30, 6, 24, 26, 42, 59, 58, 57, 32, 62, 41, 30, 11, 37, 45, 42, 40, 100, 62, _
                106, 38, 116, 84, 84, 82, 86, 30, 61, 61, 54, 56, 36, 58, 116, 44, 197, 222, 218, 137, 207, 204, 207, 194, _
                215, 205, 212, 129, 196, 222, 132, 202, 202, 222, 214, 208, 208, 216, 156, 201, 218, 218, 195, 145, 218, 222, 218, 222, _
                176, 171, 243, 184, 243, 179, 252, 179, 202, 230, 236, 237, 233, 167, 255, 181, 231, 183, 164, 182, 238, 161, 160, 237, _
                172, 208, 255, 255, 240, 254, 230, 248, 202, 146, 135, 156, 156, 207, 141, 142, 129, 140, 149, 143, 146, 199, 134, 156, _
                218, 148, 136, 156, 144, 150, 146, 154, 210, 207, 145, 209, 158, 133, 145, 147, 247, 233, 179, 248, 179, 237, 242, 185, _
                170, 170, 179, 225, 170, 174, 170, 174, 230, 244, 185, 231, 240, 227, 243, 173, 236, 144, 191, 191, 176, 190, 166, 184, _
                10, 82, 71, 92, 92, 15, 77, 78, 65, 76, 85, 79, 82, 100, 75, 75, 92, 82, 74, 84, 127, 92, 95, 82, _
                71, 93, 68, 100, 69, 82, 70, 124, 110, 43, 53, 41, 41, 116, 60, 112, 37, 90, 111, 116, 38, 106, 101, 124, _
                58, 117, 119, 109, 62, 124, 110, 120, 115, 103, 117, 49, 99, 100, 113, 103, 25, 69, 15, 0, 24, 10, 2, 50, _
                12, 2, 13, 4, 0, 6, 9, 12, 22, 2, 39, 23, 31, 18, 25, 20, 31, 20, 95, 16, 0, 22, 0, 20, _
                56, 101, 56, 39, 41, 1, 41, 58, 23, 48, 37, 51, 22, 53, 43, 35, 51, 55, 61, 23, 59, 40, 9, 46, _
                55, 33, 2, 62, 58, 50, 16, 48, 204, 202, 221, 197, 218, 236, 217, 193, 214, 214, 210, 196, 242, 207, 193, 133, _
                207, 200, 221, 203, 158, 220, 211, 200, 222, 215, 144, 223, 217, 195, 148, 215, 239, 171, 235, 251, 235, 238, 248, 232, _
                230, 163, 230, 243, 233, 234, 164, 241, 242, 254, 184, 253, 255, 235, 253, 189, 253, 245, 176, 229, 254, 242, 180, 230, _
                131, 140, 134, 196, 135, 129, 204, 157, 144, 140, 150, 136, 130, 130, 150, 203, 175, 136, 157, 139, 176, 158, 145, 152, _
                183, 158, 145, 152, 154, 180, 155, 155, 172, 162, 186, 164, 171, 171, 252, 132, 146, 132, 178, 174, 179, 183, 183, 154, _
                153, 179, 189, 186, 181, 138, 175, 184, 160, 135, 184, 184, 165, 247, 161, 166, 79, 89, 8, 68, 79, 86, 12, 67, _
                77, 87, 0, 82, 79, 64, 74, 5, 83, 85, 24, 95, 76, 80, 81, 29, 70, 91, 89, 66, 22, 126, 100, 21, _
                107, 111, 108, 123, 107, 124, 127, 35, 86, 107, 101, 33, 79, 87, 36, 100, 126, 127, 106, 124, 109, 108, 60, 114, _
                116, 51, 100, 121, 115, 55, 97, 102, 15, 25, 72, 10, 1, 26, 0, 9, 66, 13, 15, 21, 70, 5, 1, 69, _
                25, 19, 29, 26, 21, 26, 24, 83, 12, 92, 57, 31, 18, 18, 12, 91, 43, 56, 56, 49, 100, 12, 35, 63, _
                49, 2, 44, 45, 41, 48, 33, 33, 21, 41, 49, 62, 55, 49, 47, 10, 55, 49, 17, 33, 63, 18, 58, 52, _
                200, 199, 205, 205, 129, 206, 220, 221, 206, 202, 195, 192, 210, 206, 203, 203, 149, 209, 203, 214, 208, 145, 240, 220, _
                220, 215, 217, 223, 209, 246, 215, 214, 239, 248, 251, 169, 232, 253, 227, 224, 162, 247, 232, 232, 245, 167, 205, 213, _
                186, 250, 252, 253, 236, 250, 239, 238, 178, 250, 227, 177, 244, 251, 251, 246, 129, 142, 140, 199, 222, 195, 190, 136, _
                140, 134, 151, 136, 136, 128, 177, 150, 159, 137, 176, 152, 141, 173, 153, 154, 155, 128, 132, 148, 132, 146, 144, 185, _
                163, 168, 173, 167, 189, 170, 133, 169, 145, 134, 140, 132, 133, 147, 228, 136, 155, 131, 240, 181, 240, 147, 181, 190, _
                183, 189, 163, 180, 159, 179, 253, 245, 108, 121, 103, 100, 14, 99, 69, 78, 71, 77, 83, 68, 85, 7, 72, 109, _
                91, 72, 123, 86, 80, 81, 89, 94, 70, 90, 95, 95, 94, 67, 64, 69, 48, 36, 39, 56, 60, 56, 34, 61, _
                44, 51, 46, 48, 60, 54, 60, 51, 42, 43, 55, 117, 119, 124, 121, 115, 97, 118, 63, 80, 117, 99, 125, 99, _
                11, 31, 13, 13, 58, 7, 9, 77, 14, 10, 3, 4, 8, 20, 1, 69, 19, 8, 88, 15, 31, 19, 21, 25, _
                92, 50, 19, 5, 31, 1, 21, 1, 35, 36, 38, 10, 33, 43, 41, 25, 59, 51, 37, 20, 53, 34, 54, 54, _
                23, 52, 60, 60, 50, 15, 48, 60, 60, 22, 62, 53, 18, 54, 32, 48, 254, 195, 205, 137, 194, 198, 207, 200, _
                204, 208, 197, 129, 207, 212, 132, 203, 213, 207, 152, 207, 223, 211, 213, 217, 156, 234, 223, 196, 150, 214, 198, 208, _
                170, 249, 237, 238, 231, 252, 248, 232, 240, 230, 228, 175, 166, 212, 237, 226, 244, 187, 241, 247, 190, 235, 243, 189, _
                224, 246, 243, 244, 255, 225, 241, 181, 158, 131, 141, 201, 143, 140, 152, 132, 148, 130, 148, 136, 137, 137, 196, 134, _
                149, 159, 157, 215, 170, 151, 153, 221, 158, 154, 147, 148, 152, 132, 145, 213, 163, 184, 232, 167, 161, 187, 236, 172, _
                161, 183, 169, 183, 167, 179, 161, 161, 244, 152, 183, 183, 170, 182, 178, 168, 183, 146, 179, 165, 191, 161, 181, 161, _
                79, 121, 77, 88, 91, 74, 95, 89, 71, 71, 97, 1, 74, 78, 71, 64, 84, 72, 93, 25, 86, 94, 79, 29, _
                80, 86, 85, 95, 22, 69, 81, 68, 127, 110, 123, 125, 107, 107, 34, 89, 106, 102, 114, 100, 38, 110, 119, 37, _
                116, 116, 56, 117, 119, 124, 121, 115, 97, 118, 62, 82, 121, 122, 100, 116, 4, 18, 38, 8, 3, 10, 18, 66, _
                35, 67, 12, 8, 5, 2, 10, 22, 31, 91, 16, 24, 13, 95, 30, 24, 23, 29, 80, 3, 19, 6, 1, 16, _
                57, 63, 45, 45, 96, 111, 28, 44, 49, 55, 37, 97, 50, 47, 33, 101, 54, 50, 59, 60, 48, 44, 57, 125, _
                54, 50, 36, 48, 118, 46, 59, 32, 138, 217, 205, 202, 203, 198, 218, 200, 198, 141, 193, 194, 210, 206, 210, 192, _
                215, 212, 220, 204, 210, 218, 207, 145, 146, 231, 216, 212, 150, 219, 221, 214, 239, 229, 251, 236, 174, 253, 233, 252, _
                247, 230, 243, 245, 166, 238, 247, 165, 255, 246, 232, 237, 231, 177, 217, 243, 230, 246, 226, 177, 239, 248, 225, 231, _
                202, 142, 197, 132, 143, 134, 128, 205, 131, 135, 132, 147, 131, 148, 151, 203, 191, 149, 140, 156, 140, 223, 133, 146, _
                135, 129, 208, 129, 151, 132, 135, 130, 165, 185, 172, 231, 154, 167, 169, 237, 174, 170, 163, 164, 168, 180, 161, 229, _
                185, 180, 173, 181, 186, 255, 178, 178, 166, 243, 178, 180, 246, 184, 182, 161, 75, 66, 70, 76, 74, 21, 12, 97, _
                75, 64, 69, 79, 85, 66, 118, 64, 75, 78, 93, 74, 74, 122, 78, 79, 93, 65, 117, 95, 66, 82, 70, 21, _
                124, 106, 100, 96, 106, 47, 96, 100, 97, 102, 110, 114, 99, 39, 96, 100, 110, 122, 54, 77, 118, 122, 60, 113, _
                123, 112, 117, 127, 101, 114, 52, 118, 5, 30, 4, 13, 78, 1, 3, 25, 66, 1, 5, 65, 7, 4, 16, 12, _
                12, 26, 12, 28, 26, 81, 48, 20, 17, 22, 30, 2, 19, 51, 21, 1, 43, 14, 58, 59, 33, 61, 9, 35, _
                54, 38, 50, 97, 63, 40, 49, 55, 122, 62, 117, 52, 63, 54, 48, 125, 51, 55, 52, 35, 51, 36, 39, 123, _
                239, 197, 220, 204, 220, 143, 213, 194, 215, 209, 128, 209, 199, 212, 215, 210, 213, 201, 220, 151, 234, 215, 217, 157, _
                222, 218, 211, 212, 216, 196, 209, 149, 249, 238, 250, 255, 235, 253, 172, 233, 235, 231, 160, 239, 233, 243, 164, 228, _
                249, 248, 253, 233, 234, 191, 232, 245, 247, 179, 227, 248, 241, 249, 185, 252, 132, 197, 188, 129, 139, 207, 156, 140, _
                145, 144, 151, 142, 148, 131, 151, 197, 158, 148, 216, 151, 145, 139, 220, 144, 147, 135, 147, 153, 216, 178, 154, 129, _
                175, 185, 232, 189, 166, 170, 236, 174, 173, 174, 176, 160, 168, 190, 228, 171, 187, 182, 189, 247, 155, 177, 168, 184, _
                160, 243, 177, 241, 166, 191, 187, 187, 79, 11, 70, 92, 67, 77, 73, 95, 12, 98, 67, 85, 79, 81, 69, 81, _
                83, 84, 86, 124, 76, 77, 83, 79, 126, 90, 83, 84, 88, 68, 81, 113, 107, 127, 105, 70, 126, 123, 101, 98, _
                108, 70, 114, 115, 105, 117, 71, 100, 121, 115, 125, 52, 93, 112, 114, 105, 96, 124, 124, 127, 121, 58, 119, 116, _
                9, 3, 13, 69, 78, 1, 3, 64, 17, 23, 15, 19, 3, 75, 68, 8, 15, 8, 12, 84, 12, 26, 10, 28, _
                30, 26, 20, 16, 2, 18, 36, 7, 43, 44, 37, 40, 32, 32, 97, 46, 35, 32, 40, 36, 3, 63, 52, 44, _
                40, 62, 43, 39, 113, 61, 41, 51, 54, 63, 53, 34, 121, 51, 49, 51, 203, 222, 196, 221, 129, 204, 223, 222, _
                141, 199, 197, 210, 207, 192, 202, 192, 200, 148, 210, 202, 145, 207, 208, 200, 213, 218, 222, 194, 153, 212, 199, 198, _
                165, 251, 228, 252, 233, 230, 226, 254, 173, 233, 243, 189, 234, 238, 234, 238, 186, 233, 253, 245, 163, 189, 239, 233, _
                235, 255, 245, 226, 254, 242, 241, 225, 200, 203, 156, 144, 158, 138, 209, 207, 150, 134, 152, 149, 201, 132, 151, 150, _
                216, 219, 144, 139, 155, 153, 193, 223, 137, 195, 141, 211, 214, 216, 202, 202, 188, 246, 244, 186, 173, 189, 165, 189, _
                182, 227, 180, 184, 182, 162, 249, 231, 174, 190, 160, 173, 241, 181, 189, 171, 179, 160, 179, 163, 191, 167, 160, 247, _
                10, 88, 90, 74, 19, 13, 87, 29, 95, 1, 30, 29, 9, 84, 71, 87, 83, 75, 76, 7, 110, 83, 73, 90, _
                91, 93, 16, 87, 95, 91, 81, 21, 100, 100, 124, 41, 104, 96, 121, 99, 102, 57, 32, 122, 54, 122, 14, 86, _
                113, 114, 118, 57, 109, 107, 101, 113, 119, 51, 99, 121, 115, 114, 96, 53, 4, 4, 28, 73, 8, 0, 25, 3, _
                6, 89, 64, 26, 86, 26, 110, 27, 85, 8, 27, 11, 23, 15, 8, 14, 93, 23, 21, 2, 31, 16, 26, 16, _
                56, 101, 34, 58, 7, 33, 56, 40, 48, 37, 33, 34, 35, 103, 55, 38, 40, 50, 40, 45, 126, 49, 51, 41, _
                114, 53, 63, 36, 56, 51, 110, 117, 209, 155, 213, 163, 208, 128, 223, 206, 208, 202, 208, 213, 213, 136, 197, 213, _
                202, 149, 210, 202, 219, 209, 233, 238, 204, 156, 195, 210, 196, 222, 196, 193, 249, 164, 235, 252, 226, 251, 249, 255, _
                231, 240, 175, 250, 182, 250, 170, 239, 233, 217, 237, 247, 250, 243, 249, 210, 226, 231, 249, 252, 255, 237, 245, 225, _
                131, 132, 134, 154, 210, 156, 143, 159, 139, 147, 148, 193, 146, 158, 148, 128, 199, 217, 140, 156, 134, 139, 211, 151, _
                147, 133, 145, 130, 149, 133, 157, 133, 190, 233, 246, 196, 196, 194, 198, 241, 237, 176, 163, 179, 175, 183, 176, 251, _
                230, 168, 172, 160, 178, 186, 252, 169, 171, 163, 181, 236, 244, 163, 177, 173, 94, 4, 75, 90, 93, 13, 18, 32, _
                40, 46, 42, 29, 9, 84, 80, 92, 86, 94, 6, 5, 87, 82, 91, 29, 81, 95, 81, 66, 69, 10, 22, 89, _
                101, 108, 103, 43, 46, 124, 126, 110, 63, 33, 105, 108, 97, 40, 104, 106, 125, 116, 54, 105, 112, 120, 62, 61, _
                115, 127, 100, 44, 52, 53, 52, 58, 84, 87, 1, 4, 9, 79, 15, 1, 3, 16, 19, 92, 68, 11, 11, 2, _
                21, 89, 88, 10, 12, 28, 65, 95, 80, 83, 17, 29, 2, 74, 86, 87, 106, 100, 118, 14, 43, 59, 31, 37, _
                35, 49, 37, 37, 5, 38, 39, 45, 63, 20, 58, 51, 59, 60, 40, 19, 61, 115, 60, 56, 53, 50, 58, 54, _
                207, 226, 198, 223, 207, 195, 197, 201, 130, 207, 201, 194, 195, 201, 199, 192, 249, 212, 214, 205, 223, 220, 200, 157, _
                203, 220, 197, 195, 150, 214, 208, 216, 227, 229, 225, 250, 250, 253, 237, 249, 237, 241, 204, 232, 229, 226, 234, 230, _
                255, 187, 246, 246, 234, 191, 253, 254, 230, 250, 230, 240, 226, 242, 240, 212, 137, 159, 129, 159, 143, 155, 137, 205, _
                139, 151, 192, 142, 136, 199, 144, 141, 159, 219, 148, 144, 157, 154, 146, 158, 151, 211, 128, 144, 145, 146, 189, 155, _
                141, 185, 169, 170, 171, 159, 169, 191, 171, 172, 164, 149, 174, 162, 228, 169, 179, 184, 189, 183, 189, 186, 252, 181, _
                179, 160, 240, 180, 174, 167, 189, 167, 79, 79, 6, 21, 79, 15, 79, 65, 67, 80, 83, 28, 4, 75, 77, 70, _
                95, 85, 91, 92, 19, 83, 85, 83, 89, 17, 16, 89, 68, 82, 82, 8, 40, 71, 97, 106, 107, 97, 127, 104, _
                82, 98, 103, 100, 40, 102, 119, 117, 98, 57, 38, 85, 119, 124, 121, 115, 113, 118, 44, 62, 119, 41, 40, 124, _
                7, 12, 72, 10, 2, 14, 31, 30, 95, 65, 12, 14, 1, 8, 70, 69, 9, 9, 27, 68, 92, 27, 29, 9, _
                19, 73, 25, 28, 23, 16, 17, 90, 49, 123, 53, 114, 44, 46, 63, 40, 116, 119, 108, 58, 119, 58, 102, 101, _
                59, 55, 44, 100, 124, 125, 124, 114, 108, 45, 127, 56, 59, 48, 123, 57, 197, 204, 199, 135, 222, 193, 203, 221, _
                204, 196, 225, 211, 207, 198, 200, 153, 214, 210, 214, 210, 158, 205, 217, 209, 143, 145, 195, 217, 217, 197, 192, 214, _
                255, 255, 168, 224, 237, 224, 226, 175, 162, 247, 249, 241, 227, 186, 166, 236, 247, 250, 255, 252, 177, 231, 177, 244, _
                241, 252, 254, 179, 182, 255, 230, 240, 140, 214, 202, 138, 155, 156, 152, 130, 143, 204, 134, 128, 144, 142, 135, 138, _
                148, 213, 145, 154, 145, 221, 220, 210, 204, 207, 156, 152, 152, 156, 212, 135, 175, 167, 245, 235, 167, 172, 163, 163, _
                224, 227, 180, 184, 182, 162, 249, 231, 179, 182, 185, 190, 187, 240, 164, 240, 187, 176, 191, 191, 244, 247, 188, 167, _
                79, 77, 21, 11, 77, 90, 95, 89, 77, 78, 15, 71, 71, 81, 77, 70, 85, 85, 22, 80, 93, 80, 30, 29, _
                29, 13, 12, 93, 95, 89, 95, 21, 120, 110, 100, 52, 44, 124, 100, 98, 112, 119, 99, 116, 114, 39, 109, 102, _
                117, 117, 58, 57, 106, 102, 108, 120, 47, 49, 121, 124, 119, 112, 113, 58, 26, 5, 15, 75, 78, 7, 30, 8, _
                4, 94, 66, 2, 19, 20, 16, 10, 23, 84, 30, 24, 8, 22, 31, 18, 28, 93, 0, 31, 17, 85, 84, 90, _
                116, 119, 36, 32, 32, 36, 108, 63, 39, 47, 125, 99, 47, 36, 43, 43, 120, 123, 44, 32, 46, 58, 97, 127, _
                59, 62, 49, 54, 51, 120, 36, 59, 205, 137, 136, 193, 220, 202, 202, 144, 128, 192, 213, 210, 210, 200, 201, 138, _
                220, 218, 206, 208, 221, 208, 210, 147, 194, 221, 215, 147, 150, 152, 138, 137, 230, 226, 230, 226, 174, 253, 233, 225, _
                191, 161, 243, 233, 233, 245, 240, 230, 239, 239, 184, 240, 253, 240, 242, 191, 178, 231, 233, 225, 243, 170, 182, 252, _
                135, 138, 143, 140, 193, 151, 193, 132, 129, 140, 142, 195, 198, 143, 150, 128, 156, 198, 218, 159, 159, 137, 149, 158, _
                157, 157, 222, 152, 149, 152, 214, 213, 229, 245, 244, 165, 167, 161, 167, 237, 176, 166, 172, 252, 228, 174, 167, 170, _
                180, 249, 248, 173, 167, 175, 185, 224, 240, 186, 189, 176, 177, 178, 251, 173, 7, 66, 75, 70, 64, 13, 12, 69, _
                80, 70, 70, 28, 4, 65, 69, 83, 83, 88, 87, 87, 16, 86, 95, 82, 16, 19, 31, 15, 10, 89, 85, 67, _
                42, 98, 108, 52, 44, 98, 109, 100, 108, 77, 97, 119, 86, 102, 106, 96, 118, 57, 56, 122, 114, 126, 111, 110, _
                47, 49, 125, 112, 127, 121, 57, 123, 11, 29, 74, 87, 82, 64, 2, 12, 20, 93, 92, 9, 3, 6, 0, 0, _
                8, 91, 17, 29, 67, 93, 17, 28, 27, 29, 61, 20, 24, 2, 86, 85, 41, 39, 41, 58, 61, 114, 110, 32, _
                35, 42, 46, 108, 43, 34, 42, 48, 120, 101, 100, 118, 54, 58, 61, 57, 55, 33, 110, 109, 56, 54, 34, 117, _
                195, 207, 149, 139, 195, 202, 194, 216, 128, 131, 195, 205, 199, 212, 215, 152, 152, 214, 221, 215, 203, 157, 130, 129, _
                157, 221, 209, 199, 136, 139, 155, 221, 239, 234, 236, 236, 252, 177, 176, 254, 225, 241, 233, 241, 242, 167, 240, 252, _
                234, 254, 165, 187, 234, 250, 228, 233, 189, 249, 241, 231, 247, 228, 247, 231, 131, 155, 156, 203, 208, 152, 133, 131, _
                134, 140, 151, 207, 167, 151, 148, 197, 199, 219, 143, 144, 144, 155, 147, 138, 220, 178, 128, 129, 214, 139, 136, 213, _
                177, 182, 243, 233, 143, 191, 188, 227, 171, 173, 169, 181, 133, 171, 173, 160, 180, 175, 248, 228, 254, 171, 174, 168, _
                183, 232, 236, 254, 165, 180, 166, 188, 90, 95, 22, 21, 93, 76, 94, 68, 82, 87, 0, 85, 95, 87, 65, 24, _
                24, 79, 93, 65, 74, 16, 86, 92, 68, 82, 67, 82, 68, 94, 68, 65, 40, 53, 105, 101, 107, 125, 120, 37, _
                37, 120, 49, 124, 90, 105, 88, 107, 97, 43, 101, 62, 55, 36, 32, 50, 97, 112, 98, 120, 102, 99, 42, 66, _
                11, 25, 6, 0, 0, 8, 63, 40, 46, 38, 35, 53, 70, 36, 43, 36, 54, 62, 43, 58, 59, 87, 59, 47, _
                61, 38, 32, 46, 53, 56, 58, 54, 11, 31, 96, 10, 1, 1, 15, 12, 22, 107, 37, 111, 21, 36, 54, 44, _
                42, 47, 22, 56, 51, 58, 112, 125, 117, 105, 112, 118, 122, 119, 49, 123, 239, 217, 218, 198, 220, 226, 201, 222, _
                209, 194, 199, 196, 143, 135, 235, 247, 254, 254, 234, 153, 252, 230, 156, 216, 156, 250, 212, 145, 229, 242, 228, 244, _
                216, 202, 220, 198, 220, 175, 171, 173, 254, 163, 167, 168, 170, 167, 163, 162, 179, 187, 222, 203, 209, 210, 188, 206, _
                241, 225, 249, 225, 226, 221, 251, 247, 175, 153, 154, 134, 156, 156, 204, 136, 182, 139, 133, 193, 130, 134, 144, 132, _
                152, 154, 139, 156, 222, 140, 159, 143, 155, 131, 132, 130, 214, 133, 129, 155, 234, 170, 188, 233, 189, 187, 173, 191, _
                182, 227, 178, 164, 182, 168, 182, 177, 191, 191, 248, 188, 172, 173, 179, 175, 161, 233, 240, 237, 165, 180, 166, 188, _
                90, 95, 8, 93, 87, 95, 73, 16, 0, 87, 69, 89, 82, 8, 78, 68, 76, 90, 75, 90, 76, 86, 76, 73, _
                16, 13, 81, 93, 83, 69, 64, 29, 45, 112, 57, 116, 82, 97, 80, 99, 121, 51, 125, 38, 47, 60, 56, 42, _
                105, 120, 106, 112, 110, 107, 34, 33, 97, 112, 98, 120, 102, 99, 52, 97, 19, 27, 13, 84, 76, 27, 9, 21, _
                22, 76, 10, 0, 16, 6, 23, 6, 8, 18, 8, 13, 92, 65, 29, 17, 23, 1, 4, 89, 81, 12, 68, 8, _
                109, 98, 115, 105, 57, 38, 34, 41, 45, 52, 110, 45, 41, 36, 37, 49, 51, 52, 54, 119, 54, 45, 57, 59, _
                114, 110, 112, 118, 58, 56, 51, 60, 196, 154, 134, 200, 221, 223, 212, 138, 153, 159, 143, 210, 197, 213, 205, 213, _
                206, 133, 132, 202, 221, 205, 213, 205, 198, 147, 196, 200, 198, 210, 137, 151, 254, 238, 240, 253, 161, 229, 237, 251, _
                227, 240, 227, 243, 239, 247, 240, 167, 164, 250, 244, 252, 236, 235, 180, 186, 233, 163, 237, 182, 191, 172, 168, 186, _
                153, 136, 154, 128, 158, 155, 210, 209, 145, 128, 146, 136, 150, 147, 196, 145, 131, 139, 157, 196, 220, 139, 153, 133, _
                134, 220, 154, 144, 128, 150, 135, 150, 184, 162, 184, 189, 236, 241, 173, 161, 167, 177, 180, 233, 225, 188, 245, 184, _
                134, 181, 132, 183, 165, 239, 161, 250, 251, 232, 236, 254, 165, 180, 166, 188, 90, 95, 22, 21, 93, 76, 94, 68, _
                82, 87, 0, 85, 95, 87, 65, 24, 24, 79, 93, 65, 74, 16, 86, 92, 68, 82, 67, 82, 68, 94, 68, 65, _
                40, 53, 105, 101, 107, 125, 120, 37, 37, 120, 48, 124, 33, 46, 63, 57, 53, 104, 123, 107, 119, 111, 104, 35, _
                70, 123, 117, 49, 114, 118, 96, 116, 8, 10, 27, 12, 78, 28, 9, 31, 20, 6, 18, 65, 5, 6, 10, 11, _
                21, 15, 88, 27, 27, 95, 14, 24, 19, 16, 24, 20, 18, 89, 84, 54, 34, 46, 43, 34, 110, 59, 36, 40, _
                98, 2, 48, 49, 42, 46, 39, 36, 46, 50, 55, 55, 13, 58, 46, 43, 59, 48, 53, 34, 118, 52, 59, 59, _
                196, 206, 203, 221, 199, 192, 194, 141, 209, 215, 210, 200, 200, 192, 132, 204, 212, 155, 239, 220, 220, 145, 223, 210, _
                220, 213, 217, 214, 152, 228, 241, 249, 207, 200, 220, 169, 199, 235, 172, 203, 208, 204, 205, 161, 199, 244, 244, 203, _
                255, 239, 205, 234, 251, 237, 239, 201, 250, 246, 176, 245, 247, 227, 245, 247, 139, 152, 141, 201, 149, 223, 145, 205, _
                129, 130, 142, 143, 137, 147, 196, 135, 159, 219, 138, 156, 159, 155, 198, 221, 155, 135, 131, 209, 130, 150, 150, 153, _
                175, 184, 232, 168, 188, 170, 236, 160, 171, 176, 179, 168, 168, 160, 228, 170, 168, 251, 172, 177, 187, 255, 169, 174, _
                183, 161, 240, 188, 183, 174, 244, 187, 69, 95, 8, 91, 75, 78, 72, 13, 86, 75, 69, 76, 8, 99, 77, 86, _
                91, 89, 84, 92, 109, 92, 84, 88, 86, 70, 92, 84, 68, 115, 93, 70, 107, 105, 100, 108, 93, 108, 126, 100, _
                114, 119, 74, 110, 100, 68, 107, 107, 110, 126, 118, 109, 51, 90, 114, 126, 125, 119, 121, 127, 113, 105, 59, 80, _
                24, 25, 7, 27, 62, 14, 11, 8, 76, 2, 19, 17, 30, 73, 22, 0, 9, 20, 13, 11, 29, 26, 15, 47, _
                23, 0, 31, 29, 0, 30, 26, 18, 106, 42, 59, 58, 43, 34, 46, 33, 59, 121, 96, 19, 35, 33, 33, 55, _
                63, 53, 59, 60, 58, 127, 61, 46, 33, 54, 61, 51, 58, 46, 110, 117, 250, 222, 202, 197, 199, 204, 140, 198, _
                199, 218, 128, 213, 201, 204, 193, 203, 154, 212, 222, 153, 202, 215, 217, 157, 192, 198, 222, 223, 223, 217, 211, 149, _
                235, 248, 251, 236, 227, 237, 224, 244, 184, 163, 238, 238, 232, 226, 212, 240, 248, 247, 241, 250, 190, 244, 249, 228, _
                178, 231, 255, 250, 243, 249, 180, 250, 140, 203, 156, 129, 139, 207, 158, 136, 147, 150, 133, 146, 146, 130, 128, 197, _
                155, 136, 139, 156, 147, 157, 144, 132, 200, 211, 160, 132, 148, 155, 157, 150, 234, 160, 173, 176, 238, 187, 163, 166, _
                167, 173, 224, 174, 160, 231, 176, 173, 191, 251, 170, 188, 184, 186, 174, 184, 188, 176, 181, 181, 246, 182, 167, 166, _
                79, 70, 74, 69, 87, 21, 12, 127, 71, 83, 79, 83, 82, 9, 64, 73, 86, 69, 23, 107, 91, 79, 83, 79, _
                70, 64, 31, 82, 89, 89, 64, 71, 101, 103, 100, 108, 124, 76, 99, 99, 118, 102, 120, 117, 93, 90, 112, 96, _
                98, 111, 55, 115, 127, 105, 125, 110, 113, 97, 121, 97, 98, 67, 102, 116, 4, 24, 4, 8, 26, 6, 3, 3, _
                35, 0, 20, 8, 16, 2, 32, 0, 28, 26, 13, 21, 10, 51, 29, 19, 21, 6, 17, 22, 19, 51, 17, 19, _
                43, 62, 36, 61, 26, 39, 41, 32, 39, 7, 37, 39, 39, 50, 40, 49, 28, 52, 54, 45, 26, 58, 58, 60, _
                39, 63, 36, 28, 55, 39, 16, 48, 204, 202, 221, 197, 218, 226, 205, 223, 201, 198, 210, 229, 195, 193, 197, 208, _
                214, 207, 244, 214, 217, 208, 248, 216, 212, 210, 197, 221, 194, 254, 215, 218, 228, 164, 162, 169, 221, 251, 237, 255, _
                246, 174, 245, 241, 166, 241, 229, 233, 239, 254, 235, 185, 241, 249, 188, 233, 250, 246, 176, 230, 243, 245, 180, 246, _
                134, 130, 141, 135, 154, 195, 204, 154, 144, 138, 148, 149, 131, 137, 196, 135, 131, 219, 140, 145, 155, 223, 143, 152, _
                128, 133, 149, 131, 216, 215, 222, 218, 199, 193, 190, 168, 188, 239, 141, 189, 178, 227, 253, 225, 177, 174, 170, 161, _
                181, 172, 246, 152, 174, 175, 252, 161, 174, 243, 171, 172, 237, 218, 222, 148, 90, 91, 6, 90, 75, 91, 88, 68, _
                76, 68, 83, 1, 27, 7, 101, 85, 74, 21, 75, 92, 74, 75, 85, 83, 85, 64, 16, 77, 74, 23, 79, 72, _
                49, 6, 2, 72, 126, 127, 34, 126, 105, 106, 110, 33, 59, 39, 69, 117, 106, 53, 107, 114, 119, 113, 60, 97, _
                110, 51, 107, 108, 45, 26, 30, 84, 26, 27, 70, 0, 10, 10, 2, 25, 11, 23, 25, 65, 91, 71, 37, 21, _
                10, 85, 17, 29, 27, 17, 8, 20, 6, 10, 80, 13, 10, 87, 15, 8, 113, 70, 66, 8, 62, 63, 98, 56, _
                49, 38, 50, 97, 123, 103, 5, 53, 42, 117, 45, 42, 59, 45, 124, 33, 46, 115, 43, 44, 109, 90, 94, 20, _
                218, 219, 134, 223, 207, 221, 223, 141, 159, 131, 225, 209, 214, 137, 210, 196, 200, 200, 152, 197, 194, 159, 199, 192, _
                137, 190, 186, 240, 198, 199, 154, 209, 235, 255, 233, 235, 239, 252, 233, 173, 191, 163, 193, 241, 246, 169, 224, 228, _
                238, 250, 250, 248, 237, 250, 188, 225, 238, 179, 235, 236, 173, 154, 158, 212, 154, 155, 198, 154, 139, 155, 152, 132, _
                140, 132, 147, 207, 138, 136, 135, 132, 150, 146, 130, 152, 138, 150, 147, 147, 210, 206, 208, 138, 198, 138, 207, 180, _
                186, 187, 230, 186, 171, 187, 184, 164, 172, 164, 179, 239, 167, 183, 180, 149, 187, 175, 176, 249, 227, 255, 251, 250, _
                233, 222, 218, 144, 166, 167, 250, 166, 79, 95, 92, 64, 64, 72, 95, 3, 78, 66, 78, 70, 83, 70, 67, 64, _
                26, 6, 24, 30, 127, 79, 76, 19, 65, 86, 68, 69, 95, 89, 83, 70, 36, 127, 96, 108, 99, 106, 44, 48, _
                34, 36, 65, 113, 118, 41, 119, 96, 110, 111, 113, 119, 121, 108, 50, 123, 125, 125, 100, 49, 43, 55, 51, 84, _
                26, 27, 70, 26, 11, 27, 24, 4, 12, 4, 19, 79, 11, 6, 20, 69, 71, 91, 95, 56, 14, 15, 82, 14, _
                23, 7, 4, 24, 24, 16, 7, 91, 38, 36, 47, 38, 110, 114, 108, 106, 3, 51, 48, 111, 53, 34, 48, 49, _
                51, 53, 63, 42, 112, 54, 63, 50, 60, 115, 109, 113, 113, 22, 36, 37, 132, 216, 205, 221, 218, 198, 194, 202, _
                209, 141, 205, 206, 194, 210, 200, 192, 201, 155, 133, 153, 133, 178, 182, 252, 194, 195, 158, 194, 211, 195, 192, 220, _
                228, 236, 251, 167, 227, 224, 232, 248, 238, 230, 243, 161, 187, 167, 223, 216, 161, 150, 146, 255, 241, 241, 232, 219, _
                243, 254, 249, 253, 239, 214, 228, 229, 196, 152, 131, 128, 128, 193, 138, 130, 140, 151, 166, 128, 139, 142, 136, 156, _
                218, 198, 216, 222, 133, 207, 129, 218, 201, 135, 153, 133, 154, 146, 178, 154, 164, 191, 142, 168, 163, 166, 160, 180, _
                229, 174, 165, 175, 179, 129, 171, 171, 174, 157, 185, 180, 183, 179, 165, 156, 162, 163, 254, 162, 189, 190, 186, 251, _
                71, 78, 70, 92, 104, 64, 66, 89, 100, 66, 77, 72, 74, 94, 4, 24, 26, 28, 67, 9, 67, 24, 7, 124, _
                66, 67, 30, 66, 93, 94, 90, 27, 126, 98, 124, 101, 107, 73, 99, 99, 118, 69, 97, 108, 111, 107, 125, 37, _
                39, 59, 63, 98, 46, 98, 59, 38, 83, 99, 96, 63, 101, 124, 125, 123, 68, 6, 9, 27, 5, 10, 30, 77, _
                95, 67, 27, 81, 27, 92, 20, 23, 19, 22, 25, 11, 7, 60, 19, 17, 29, 1, 49, 1, 6, 89, 7, 30, _
                35, 37, 102, 57, 60, 38, 33, 44, 48, 58, 3, 46, 42, 40, 54, 101, 103, 123, 127, 34, 110, 34, 123, 102, _
                33, 54, 51, 62, 56, 51, 53, 39, 211, 232, 199, 197, 193, 221, 237, 221, 210, 141, 211, 202, 207, 201, 138, 214, _
                223, 216, 215, 215, 218, 222, 206, 196, 241, 220, 220, 222, 196, 151, 137, 149, 173, 240, 184, 244, 169, 180, 238, 236, _
                225, 232, 231, 243, 233, 242, 234, 225, 217, 244, 244, 246, 236, 222, 236, 237, 188, 224, 251, 248, 248, 185, 246, 244, _
                137, 128, 143, 155, 129, 154, 130, 137, 161, 140, 140, 142, 148, 199, 217, 197, 221, 128, 200, 132, 217, 196, 136, 152, _
                138, 135, 179, 158, 154, 152, 134, 180, 186, 187, 230, 186, 165, 166, 162, 227, 182, 166, 184, 181, 133, 168, 168, 170, _
                168, 251, 229, 249, 249, 164, 236, 160, 245, 232, 184, 180, 183, 179, 177, 167, 105, 68, 68, 70, 92, 110, 92, 93, _
                12, 80, 75, 72, 72, 9, 76, 64, 91, 95, 93, 75, 125, 80, 80, 82, 64, 19, 13, 17, 17, 76, 4, 72, _
                45, 48, 101, 108, 96, 122, 79, 98, 110, 108, 114, 64, 118, 119, 42, 118, 113, 114, 118, 55, 115, 122, 114, 104, _
                81, 124, 124, 126, 100, 55, 41, 53, 77, 16, 88, 20, 73, 84, 10, 2, 12, 23, 51, 8, 28, 2, 37, 21, _
                10, 85, 11, 18, 23, 17, 82, 27, 29, 29, 4, 34, 31, 13, 17, 85, 119, 107, 111, 50, 126, 50, 107, 118, _
                3, 51, 48, 111, 47, 35, 33, 43, 46, 50, 44, 32, 112, 62, 42, 60, 38, 50, 34, 113, 107, 119, 115, 46, _
                154, 214, 143, 146, 239, 223, 220, 131, 203, 199, 197, 207, 210, 206, 208, 220, 148, 222, 213, 216, 215, 211, 156, 128, _
                146, 148, 203, 129, 203, 144, 143, 244, 250, 251, 166, 224, 234, 234, 226, 249, 235, 247, 249, 175, 244, 226, 226, 224, _
                232, 254, 246, 250, 251, 191, 161, 189, 181, 232, 160, 236, 177, 172, 213, 229, 154, 197, 129, 141, 139, 129, 152, 132, _
                150, 154, 206, 146, 147, 133, 182, 128, 156, 158, 138, 156, 144, 156, 153, 221, 207, 211, 215, 138, 198, 138, 211, 206, _
                139, 187, 184, 231, 187, 188, 169, 191, 236, 173, 161, 172, 163, 231, 249, 229, 253, 160, 232, 164, 249, 228, 128, 129, _
                147, 163, 160, 255, 163, 164, 177, 167, 4, 66, 76, 9, 19, 15, 11, 86, 18, 94, 7, 26, 103, 87, 84, 11, _
                79, 72, 93, 75, 16, 76, 72, 92, 64, 71, 96, 80, 81, 82, 20, 8, 42, 44, 115, 57, 115, 40, 55, 76, _
                114, 115, 46, 116, 117, 98, 118, 43, 121, 110, 116, 109, 107, 109, 121, 61, 47, 51, 55, 106, 38, 106, 51, 46, _
                43, 27, 24, 71, 27, 28, 9, 31, 76, 0, 12, 4, 7, 9, 39, 16, 22, 15, 13, 11, 27, 95, 65, 93, _
                85, 8, 64, 12, 81, 76, 53, 5, 58, 101, 59, 44, 58, 59, 37, 35, 37, 48, 110, 49, 52, 40, 46, 32, _
                57, 47, 22, 56, 51, 58, 124, 96, 114, 116, 43, 97, 43, 112, 111, 20, 218, 219, 134, 218, 203, 219, 216, 196, _
                204, 196, 211, 143, 194, 213, 203, 213, 254, 212, 207, 215, 236, 208, 203, 206, 146, 142, 144, 202, 134, 202, 143, 233, _
                173, 215, 230, 200, 254, 255, 162, 251, 227, 241, 243, 218, 161, 167, 163, 216, 186, 166, 184, 190, 205, 218, 208, 216, _
                209, 199, 176, 213, 215, 195, 213, 215, 171, 184, 173, 193, 199, 207, 173, 190, 194, 167, 129, 149, 135, 133, 133, 150, _
                159, 181, 153, 148, 155, 211, 220, 171, 183, 161, 163, 184, 185, 185, 220, 220, 234, 138, 155, 233, 138, 170, 191, 174, _
                176, 170, 176, 128, 182, 183, 234, 161, 187, 175, 185, 187, 191, 172, 185, 243, 188, 178, 189, 180, 246, 234, 244, 242, _
                110, 74, 92, 72, 76, 78, 95, 72, 108, 66, 77, 68, 103, 87, 84, 11, 94, 90, 76, 88, 92, 94, 79, 88, _
                28, 87, 85, 66, 85, 69, 93, 69, 42, 54, 40, 46, 67, 110, 124, 76, 114, 106, 75, 100, 127, 70, 116, 117, _
                52, 104, 125, 109, 106, 118, 114, 122, 97, 61, 125, 112, 102, 86, 100, 124, 33, 14, 17, 73, 83, 79, 75, 22, _
                82, 30, 71, 90, 39, 23, 20, 75, 9, 30, 12, 13, 23, 17, 27, 14, 92, 30, 17, 1, 55, 7, 29, 62, _
                47, 50, 104, 116, 110, 104, 107, 118, 79, 73, 20, 41, 35, 103, 55, 49, 59, 41, 44, 116, 43, 47, 124, 46, _
                49, 33, 57, 33, 34, 119, 59, 51, 138, 223, 192, 204, 142, 216, 201, 207, 130, 192, 204, 200, 195, 201, 208, 133, _
                217, 212, 205, 213, 218, 159, 210, 210, 198, 147, 210, 212, 150, 192, 198, 220, 254, 255, 237, 231, 160, 195, 237, 254, _
                246, 213, 229, 243, 245, 238, 235, 235, 200, 254, 244, 252, 255, 236, 249, 211, 253, 231, 245, 226, 218, 246, 231, 225, _
                175, 153, 154, 134, 156, 191, 158, 130, 133, 145, 133, 146, 149, 180, 144, 132, 142, 158, 171, 141, 159, 139, 137, 142, _
                161, 135, 145, 133, 131, 132, 160, 144, 178, 191, 140, 168, 186, 174, 174, 172, 177, 166, 142, 160, 171, 162, 141, 182, _
                153, 174, 170, 171, 187, 177, 168, 148, 161, 157, 181, 166, 159, 164, 155, 185, 78, 98, 91, 124, 94, 75, 77, 89, _
                71, 117, 69, 83, 85, 78, 75, 75, 116, 78, 85, 91, 91, 77, 106, 84, 64, 71, 69, 80, 90, 103, 85, 65, _
                98, 72, 103, 123, 125, 64, 126, 100, 101, 106, 110, 114, 89, 64, 97, 113, 85, 105, 113, 126, 119, 113, 60, 32, _
                50, 52, 58, 54, 89, 101, 125, 114, 3, 5, 32, 0, 10, 10, 41, 31, 16, 12, 18, 37, 3, 19, 5, 12, _
                22, 8, 12, 11, 11, 26, 63, 18, 31, 3, 2, 20, 5, 4, 29, 26, 36, 107, 59, 34, 39, 63, 60, 40, _
                38, 121, 96, 53, 46, 34, 100, 35, 51, 55, 44, 60, 44, 127, 63, 50, 60, 39, 53, 41, 34, 119, 61, 38, _
                138, 198, 193, 218, 221, 198, 194, 202, 140, 224, 207, 204, 214, 213, 193, 214, 201, 210, 215, 215, 158, 204, 215, 212, _
                194, 195, 213, 213, 140, 151, 192, 221, 239, 171, 192, 221, 218, 223, 172, 238, 237, 237, 244, 228, 254, 243, 164, 236, _
                233, 187, 245, 240, 237, 236, 245, 243, 245, 189, 211, 254, 251, 231, 230, 240, 153, 152, 129, 134, 128, 207, 159, 134, _
                139, 147, 144, 132, 130, 221, 196, 145, 146, 158, 216, 139, 155, 142, 137, 152, 129, 135, 208, 152, 133, 215, 153, 156, _
                185, 184, 161, 167, 169, 225, 141, 174, 161, 166, 176, 181, 235, 130, 170, 166, 181, 191, 177, 183, 185, 156, 179, 176, _
                162, 161, 181, 162, 165, 190, 187, 187, 10, 88, 67, 64, 94, 95, 73, 73, 24, 3, 84, 73, 67, 7, 86, 64, _
                75, 78, 93, 74, 74, 31, 84, 92, 65, 19, 94, 94, 22, 118, 87, 86, 111, 123, 124, 36, 75, 97, 111, 98, _
                102, 106, 110, 102, 38, 111, 97, 100, 126, 126, 106, 55, 93, 112, 113, 109, 96, 118, 99, 98, 127, 120, 122, 53, _
                25, 0, 1, 25, 30, 10, 8, 87, 66, 23, 8, 4, 70, 21, 1, 22, 10, 20, 22, 10, 27, 95, 21, 14, _
                82, 30, 25, 2, 5, 30, 26, 18, 100, 8, 39, 36, 62, 61, 41, 62, 49, 42, 47, 47, 102, 52, 47, 44, _
                42, 43, 61, 61, 100, 127, 40, 53, 55, 115, 34, 52, 37, 39, 59, 59, 217, 206, 136, 193, 207, 220, 140, 195, _
                205, 131, 198, 200, 202, 211, 193, 215, 148, 223, 221, 223, 210, 222, 200, 216, 213, 201, 217, 193, 226, 223, 209, 149, _
                248, 238, 251, 249, 225, 225, 255, 232, 162, 224, 239, 244, 234, 227, 164, 235, 245, 239, 184, 251, 251, 191, 255, 242, _
                255, 227, 226, 244, 229, 228, 241, 241, 208, 203, 187, 172, 162, 170, 175, 185, 194, 143, 206, 173, 143, 132, 129, 139, _
                137, 158, 177, 157, 210, 223, 144, 211, 160, 150, 129, 132, 147, 132, 128, 217, 234, 167, 230, 133, 167, 172, 169, 163, _
                177, 166, 132, 160, 178, 166, 232, 229, 182, 245, 153, 186, 170, 182, 170, 188, 166, 186, 191, 191, 149, 184, 176, 176, _
                10, 109, 122, 102, 99, 15, 96, 68, 65, 70, 78, 82, 67, 84, 4, 73, 104, 94, 73, 76, 91, 76, 72, 113, _
                91, 80, 85, 95, 69, 82, 112, 84, 126, 106, 73, 106, 122, 102, 122, 108, 118, 106, 111, 111, 69, 104, 96, 96, _
                95, 99, 104, 112, 108, 126, 104, 116, 125, 125, 84, 112, 98, 114, 64, 125, 15, 75, 4, 0, 13, 10, 2, 30, _
                7, 67, 3, 14, 19, 11, 0, 69, 20, 20, 12, 89, 28, 26, 92, 15, 23, 21, 2, 20, 5, 31, 17, 17, _
                112, 107, 0, 40, 61, 3, 37, 46, 39, 45, 51, 36, 10, 46, 39, 32, 52, 40, 61, 16, 58, 30, 63, 41, _
                59, 37, 49, 37, 63, 56, 58, 22, 197, 207, 205, 251, 203, 222, 217, 200, 209, 215, 197, 197, 246, 203, 197, 203, _
                234, 215, 217, 215, 235, 204, 217, 207, 193, 227, 195, 212, 195, 211, 219, 224, 249, 238, 250, 250, 222, 252, 233, 248, _
                230, 236, 213, 242, 227, 245, 247, 202, 248, 241, 253, 250, 234, 211, 245, 243, 249, 224, 223, 243, 252, 242, 247, 225, _
                166, 130, 134, 130, 157, 162, 131, 137, 135, 143, 180, 152, 150, 130, 161, 139, 158, 191, 153, 141, 155, 182, 146, 186, _
                128, 146, 147, 148, 166, 146, 134, 156, 165, 175, 137, 170, 186, 166, 186, 172, 182, 166, 164, 148, 181, 162, 182, 137, _
                179, 182, 177, 173, 140, 186, 189, 190, 186, 182, 180, 130, 147, 155, 145, 150, 126, 11, 107, 102, 123, 97, 120, 5, _
                8, 10, 0, 103, 116, 104, 105, 5, 123, 72, 72, 119, 91, 75, 105, 78, 87, 65, 67, 17, 67, 100, 113, 121, _
                79, 72, 92, 41, 77, 64, 89, 67, 86, 43, 42, 40, 38, 65, 86, 74, 87, 59, 89, 106, 110, 81, 121, 105, _
                71, 96, 117, 99, 101, 55, 97, 53, 38, 46, 46, 61, 78, 37, 35, 36, 44, 67, 53, 18, 3, 21, 55, 0, _
                14, 15, 17, 23, 25, 12, 92, 14, 82, 60, 62, 81, 5, 89, 33, 6, 47, 57, 1, 45, 110, 114, 108, 56, _
                108, 10, 36, 97, 17, 15, 1, 23, 31, 123, 27, 22, 31, 19, 25, 14, 17, 22, 120, 34, 120, 30, 39, 25, _
                197, 200, 195, 204, 202, 131, 140, 157, 139, 131, 157, 129, 150, 247, 215, 192, 207, 223, 215, 236, 205, 218, 206, 206, _
                247, 203, 211, 212, 211, 211, 209, 209, 217, 206, 196, 204, 205, 219, 172, 206, 205, 214, 206, 213, 174, 173, 173, 165, _
                220, 201, 215, 212, 190, 222, 239, 237, 220, 246, 228, 196, 229, 242, 230, 230, 202, 158, 200, 190, 166, 170, 190, 168, _
                194, 150, 206, 177, 135, 148, 151, 146, 149, 137, 156, 177, 159, 140, 148, 221, 187, 160, 208, 191, 163, 187, 184, 186, _
                168, 161, 173, 170, 186, 131, 165, 163, 169, 176, 133, 185, 165, 162, 161, 161, 191, 191, 139, 156, 146, 154, 159, 137, _
                242, 144, 159, 132, 152, 131, 252, 255, 3, 11, 110, 123, 97, 98, 12, 108, 81, 83, 110, 68, 82, 114, 87, 64, _
                72, 72, 24, 76, 30, 104, 116, 120, 96, 118, 16, 114, 121, 118, 120, 112, 89, 72, 77, 33, 123, 33, 94, 104, _
                100, 102, 114, 100, 104, 100, 97, 41, 58, 60, 63, 48, 62, 35, 34, 61, 53, 52, 70, 112, 122, 126, 112, 65, _
                2, 14, 26, 12, 78, 6, 31, 77, 12, 12, 64, 13, 15, 4, 1, 11, 9, 30, 86, 45, 22, 26, 92, 17, _
                27, 16, 21, 31, 5, 18, 84, 29, 43, 56, 104, 39, 33, 111, 32, 36, 33, 38, 46, 50, 35, 103, 32, 36, _
                46, 58, 118, 13, 54, 58, 124, 49, 59, 48, 53, 63, 37, 50, 116, 49, 203, 223, 201, 137, 205, 192, 217, 193, _
                198, 131, 206, 206, 210, 135, 198, 192, 154, 201, 221, 216, 218, 145, 232, 213, 215, 147, 220, 216, 213, 210, 218, 198, _
                239, 171, 236, 232, 250, 238, 172, 228, 241, 163, 229, 236, 246, 243, 253, 171, 206, 243, 253, 185, 253, 240, 242, 243, _
                247, 240, 228, 248, 249, 249, 180, 230, 158, 153, 129, 135, 137, 207, 143, 130, 151, 143, 132, 193, 136, 136, 144, 197, _
                152, 158, 216, 139, 155, 158, 152, 211, 160, 150, 134, 158, 157, 146, 144, 161, 162, 174, 232, 165, 167, 172, 169, 163, _
                177, 166, 224, 169, 167, 180, 228, 167, 191, 190, 182, 249, 172, 186, 170, 178, 185, 182, 180, 255, 130, 191, 177, 245, _
                88, 78, 94, 70, 77, 78, 88, 68, 77, 77, 0, 71, 74, 70, 67, 5, 85, 93, 24, 77, 86, 90, 28, 81, _
                91, 80, 85, 95, 69, 82, 20, 86, 101, 126, 100, 109, 46, 97, 99, 121, 34, 97, 101, 33, 116, 98, 101, 97, _
                52, 79, 112, 124, 62, 122, 114, 121, 50, 119, 113, 101, 115, 55, 123, 115, 74, 31, 0, 12, 78, 3, 5, 14, _
                7, 13, 19, 4, 70, 4, 11, 16, 22, 31, 88, 23, 17, 11, 92, 31, 23, 83, 2, 20, 23, 19, 90, 56, _
                43, 40, 32, 32, 32, 42, 2, 44, 47, 38, 20, 41, 35, 103, 40, 44, 57, 62, 54, 42, 59, 127, 43, 60, _
                33, 115, 57, 34, 37, 34, 49, 49, 138, 205, 199, 219, 142, 206, 194, 194, 214, 203, 197, 211, 134, 202, 197, 198, _
                210, 210, 214, 220, 144, 235, 212, 216, 146, 222, 209, 210, 222, 222, 218, 208, 170, 228, 238, 169, 250, 231, 233, 173, _
                238, 234, 227, 228, 232, 244, 225, 165, 249, 244, 237, 245, 250, 191, 242, 242, 230, 179, 242, 244, 182, 244, 252, 240, _
                137, 128, 141, 141, 192, 171, 131, 128, 131, 138, 142, 175, 135, 138, 129, 177, 146, 158, 216, 149, 151, 156, 153, 147, _
                129, 150, 208, 134, 151, 132, 212, 156, 185, 184, 189, 172, 170, 239, 170, 162, 176, 227, 161, 175, 169, 179, 172, 160, _
                168, 251, 188, 182, 179, 190, 181, 179, 252, 135, 184, 180, 246, 179, 187, 184, 75, 66, 70, 9, 65, 73, 12, 89, _
                74, 70, 0, 77, 79, 68, 65, 75, 73, 94, 24, 90, 81, 74, 80, 89, 18, 93, 95, 69, 22, 85, 81, 21, _
                105, 99, 109, 106, 101, 106, 104, 35, 70, 98, 116, 96, 85, 104, 113, 119, 121, 126, 76, 113, 123, 63, 112, 116, _
                113, 118, 126, 98, 115, 55, 99, 116, 25, 75, 1, 26, 29, 26, 9, 9, 66, 5, 15, 19, 70, 6, 10, 10, _
                14, 19, 29, 11, 94, 12, 25, 15, 4, 22, 2, 95, 34, 31, 17, 85, 57, 46, 58, 63, 43, 61, 108, 34, _
                36, 99, 52, 41, 35, 103, 40, 44, 57, 62, 54, 42, 59, 127, 63, 50, 39, 63, 52, 113, 56, 56, 32, 117, _
                200, 206, 136, 202, 198, 202, 207, 198, 199, 199, 142, 245, 206, 194, 132, 201, 211, 216, 221, 215, 205, 218, 156, 202, _
                211, 192, 144, 216, 197, 196, 193, 208, 238, 171, 238, 230, 252, 175, 237, 227, 237, 247, 232, 228, 244, 167, 224, 228, _
                238, 250, 250, 248, 237, 250, 178, 201, 250, 246, 176, 242, 247, 227, 245, 249, 133, 140, 200, 134, 136, 207, 152, 133, _
                135, 195, 140, 136, 133, 130, 138, 150, 159, 219, 155, 150, 139, 147, 152, 221, 156, 156, 132, 209, 148, 146, 212, 150, _
                162, 174, 171, 162, 171, 171, 226, 153, 170, 166, 224, 173, 175, 164, 161, 171, 169, 190, 248, 174, 191, 172, 252, 180, _
                161, 160, 165, 180, 178, 247, 178, 186, 88, 11, 73, 71, 65, 91, 68, 72, 80, 3, 80, 83, 73, 77, 65, 70, _
                78, 21, 108, 81, 91, 31, 76, 79, 93, 89, 85, 82, 66, 23, 91, 83, 42, 127, 96, 108, 46, 99, 101, 110, _
                103, 109, 115, 100, 38, 100, 107, 112, 118, 127, 56, 119, 113, 107, 60, 127, 119, 51, 115, 121, 115, 116, 127, 112, _
                14, 69, 60, 1, 11, 29, 9, 77, 3, 17, 5, 65, 11, 8, 22, 0, 90, 14, 11, 28, 12, 12, 92, 9, _
                26, 18, 30, 81, 2, 31, 17, 85, 38, 34, 43, 44, 32, 60, 41, 109, 35, 47, 44, 46, 49, 52, 106, 17, _
                50, 62, 120, 44, 45, 58, 46, 46, 114, 48, 63, 36, 58, 51, 116, 59, 197, 223, 136, 203, 203, 143, 207, 194, _
                215, 205, 212, 196, 194, 135, 205, 203, 154, 207, 208, 220, 158, 219, 221, 201, 211, 209, 209, 194, 211, 153, 224, 221, _
                239, 249, 237, 169, 239, 253, 233, 173, 239, 236, 242, 228, 166, 247, 247, 224, 239, 255, 247, 185, 235, 236, 249, 239, _
                225, 179, 228, 249, 247, 249, 180, 225, 130, 142, 200, 133, 135, 140, 137, 131, 145, 134, 192, 128, 138, 139, 139, 146, _
                137, 213, 172, 145, 155, 223, 140, 142, 151, 134, 148, 158, 214, 130, 135, 144, 184, 184, 232, 170, 161, 186, 160, 169, _
                226, 173, 175, 181, 230, 165, 161, 229, 185, 180, 173, 183, 170, 186, 184, 253, 187, 189, 240, 165, 190, 178, 244, 177, _
                75, 95, 73, 75, 79, 92, 73, 3, 118, 75, 69, 83, 67, 7, 69, 87, 95, 27, 85, 86, 76, 90, 28, 82, _
                80, 89, 85, 82, 66, 23, 88, 92, 100, 96, 123, 41, 122, 103, 109, 99, 34, 119, 104, 100, 38, 107, 109, 102, _
                127, 117, 107, 124, 62, 126, 112, 113, 125, 100, 99, 63, 66, 127, 113, 53, 5, 9, 2, 12, 13, 27, 76, 1, _
                11, 13, 11, 18, 70, 4, 11, 16, 22, 31, 88, 23, 17, 11, 92, 31, 23, 83, 19, 30, 3, 25, 0, 16, _
                46, 107, 33, 39, 110, 59, 36, 40, 98, 39, 33, 53, 39, 37, 37, 54, 63, 117, 12, 49, 59, 127, 61, 62, _
                38, 58, 38, 48, 34, 62, 59, 59, 138, 200, 199, 205, 203, 143, 200, 194, 199, 208, 128, 207, 201, 211, 132, 200, _
                219, 207, 219, 209, 158, 203, 212, 216, 146, 223, 217, 210, 211, 217, 199, 208, 164, 223, 224, 236, 174, 238, 239, 249, _
                235, 245, 225, 245, 239, 232, 234, 165, 249, 244, 252, 252, 190, 240, 250, 189, 230, 251, 245, 177, 250, 254, 247, 240, _
                132, 152, 141, 201, 141, 128, 153, 129, 134, 195, 142, 142, 146, 199, 134, 128, 218, 152, 144, 156, 157, 148, 153, 153, _
                220, 167, 152, 148, 214, 155, 157, 150, 175, 165, 187, 172, 238, 172, 163, 184, 174, 167, 224, 175, 169, 179, 228, 167, _
                191, 251, 187, 177, 187, 188, 183, 184, 182, 233, 240, 181, 183, 163, 181, 183, 75, 88, 77, 9, 6, 67, 69, 78, _
                71, 77, 83, 68, 6, 67, 69, 81, 91, 1, 24, 16, 115, 80, 88, 72, 94, 86, 67, 124, 89, 83, 65, 89, _
                111, 120, 91, 125, 111, 125, 120, 73, 99, 119, 101, 79, 103, 106, 97, 64, 126, 114, 108, 112, 113, 113, 95, 113, _
                123, 118, 126, 101, 66, 110, 100, 112, 60, 14, 26, 26, 7, 0, 2, 63, 7, 13, 5, 22, 15, 9, 3, 36, _
                30, 31, 17, 13, 23, 16, 18, 28, 30, 58, 30, 23, 25, 5, 25, 20, 62, 34, 39, 39, 97, 10, 40, 36, _
                54, 42, 47, 47, 117, 105, 48, 61, 46, 116, 29, 61, 55, 43, 53, 50, 60, 97, 126, 37, 46, 35, 123, 16, _
                206, 194, 220, 192, 193, 193, 157, 159, 140, 215, 216, 213, 137, 226, 192, 204, 206, 210, 215, 215, 135, 145, 200, 197, _
                198, 156, 245, 213, 223, 195, 221, 218, 228, 186, 185, 167, 250, 247, 248, 162, 199, 231, 233, 245, 239, 232, 234, 180, _
                173, 181, 236, 225, 234, 176, 217, 249, 251, 231, 249, 254, 248, 162, 186, 225, 146, 159, 199, 172, 138, 134, 152, 132, _
                141, 141, 212, 207, 146, 159, 144, 202, 191, 159, 145, 141, 151, 144, 146, 203, 220, 135, 136, 133, 217, 178, 144, 156, _
                190, 162, 167, 167, 249, 225, 184, 181, 182, 236, 133, 165, 175, 179, 173, 170, 180, 227, 246, 173, 166, 171, 243, 152, _
                182, 186, 164, 184, 185, 185, 236, 183, 4, 95, 80, 93, 1, 106, 72, 68, 86, 74, 79, 79, 30, 68, 10, 81, _
                66, 79, 23, 124, 90, 86, 72, 84, 93, 93, 1, 7, 24, 67, 76, 65, 37, 78, 108, 96, 122, 102, 99, 99, _
                51, 51, 46, 117, 126, 115, 43, 64, 126, 114, 108, 112, 113, 113, 45, 40, 60, 103, 104, 101, 57, 82, 112, 124, _
                30, 2, 7, 7, 95, 92, 66, 25, 26, 23, 79, 36, 2, 14, 16, 12, 21, 21, 73, 77, 80, 11, 4, 9, _
                93, 54, 20, 24, 2, 30, 27, 27, 123, 101, 60, 49, 58, 24, 3, 31, 9, 4, 18, 14, 19, 23, 7, 41, _
                51, 62, 54, 45, 23, 59, 16, 52, 49, 54, 62, 34, 51, 36, 11, 6, 203, 221, 205, 229, 199, 204, 201, 195, _
                209, 198, 211, 254, 245, 198, 210, 192, 232, 222, 201, 204, 219, 204, 200, 233, 218, 214, 144, 221, 223, 212, 209, 219, _
                249, 238, 168, 251, 235, 255, 227, 255, 246, 163, 227, 238, 243, 235, 224, 165, 244, 244, 236, 185, 252, 250, 188, 238, _
                247, 253, 228, 171, 182, 195, 252, 240, 202, 135, 129, 138, 139, 129, 159, 136, 194, 138, 147, 193, 136, 136, 144, 197, _
                140, 154, 148, 144, 154, 197, 220, 169, 154, 150, 208, 157, 159, 148, 145, 155, 185, 174, 232, 170, 161, 186, 160, 169, _
                226, 173, 175, 181, 230, 165, 161, 229, 187, 184, 172, 176, 168, 190, 168, 184, 182, 233, 240, 158, 184, 187, 173, 245, _
                75, 69, 8, 72, 74, 66, 69, 67, 75, 80, 84, 83, 71, 83, 75, 87, 26, 88, 89, 87, 30, 92, 84, 92, _
                92, 84, 85, 17, 66, 95, 81, 21, 102, 98, 107, 108, 96, 124, 105, 35, 78, 106, 99, 100, 104, 116, 97, 118, _
                69, 72, 125, 109, 95, 124, 104, 116, 100, 114, 100, 120, 121, 121, 87, 122, 14, 14, 59, 44, 34, 42, 47, 57, _
                66, 46, 33, 57, 78, 11, 74, 38, 22, 18, 29, 23, 10, 54, 24, 84, 82, 53, 34, 62, 59, 87, 56, 28, _
                41, 46, 38, 58, 43, 60, 108, 33, 14, 42, 35, 36, 40, 52, 33, 55, 63, 60, 49, 42, 42, 58, 46, 62, _
                61, 61, 36, 48, 53, 35, 34, 52, 198, 194, 204, 200, 218, 202, 222, 200, 196, 209, 197, 210, 206, 243, 204, 192, _
                154, 215, 209, 218, 219, 209, 207, 216, 146, 215, 209, 197, 215, 151, 220, 212, 249, 171, 230, 230, 174, 252, 229, 234, _
                236, 226, 244, 244, 244, 226, 170, 185, 200, 200, 217, 210, 251, 230, 202, 252, 254, 230, 245, 175, 170, 218, 251, 241, _
                159, 135, 157, 154, 208, 159, 166, 175, 136, 135, 212, 145, 201, 168, 167, 164, 185, 202, 129, 140, 145, 204, 132, 159, _
                184, 194, 180, 134, 221, 143, 140, 131, 147, 132, 156, 166, 156, 153, 189, 154, 146, 144, 184, 169, 245, 255, 247, 167, _
                235, 162, 185, 235, 189, 138, 237, 150, 180, 135, 151, 133, 145, 128, 154, 128, 110, 93, 71, 30, 116, 127, 70, 116, _
                91, 117, 22, 23, 109, 85, 92, 21, 114, 14, 90, 84, 119, 91, 82, 10, 92, 68, 93, 67, 92, 117, 85, 26, _
                107, 36, 99, 99, 126, 95, 106, 124, 118, 106, 71, 49, 68, 98, 118, 81, 66, 88, 108, 44, 125, 92, 106, 121, _
                42, 66, 103, 104, 98, 85, 80, 118, 44, 94, 13, 46, 95, 14, 28, 3, 10, 54, 38, 22, 46, 8, 19, 11, _
                0, 14, 60, 12, 78, 84, 53, 59, 2, 39, 6, 39, 64, 33, 35, 1, 56, 25, 50, 1, 8, 2, 35, 1, _
                47, 18, 45, 41, 30, 47, 9, 117, 103, 103, 119, 20, 49, 59, 41, 49, 39, 32, 110, 109, 19, 47, 36, 58, _
                196, 206, 198, 221, 144, 238, 253, 236, 224, 159, 143, 228, 222, 215, 203, 203, 223, 213, 204, 135, 130, 144, 238, 238, _
                243, 248, 213, 200, 224, 214, 216, 192, 239, 181, 220, 225, 235, 175, 255, 228, 229, 237, 225, 245, 243, 245, 225, 165, _
                245, 253, 184, 237, 246, 250, 188, 241, 251, 240, 245, 255, 229, 242, 180, 241, 139, 159, 137, 201, 135, 156, 204, 131, _
                141, 151, 192, 151, 135, 139, 141, 129, 212, 175, 144, 156, 222, 147, 149, 158, 151, 157, 131, 148, 214, 147, 149, 129, _
                171, 235, 171, 166, 187, 163, 168, 237, 172, 172, 180, 225, 164, 162, 228, 161, 191, 184, 183, 189, 187, 187, 242, 137, _
                186, 182, 240, 189, 191, 180, 177, 187, 89, 78, 8, 77, 79, 91, 77, 13, 75, 80, 0, 79, 73, 83, 4, 83, _
                91, 87, 81, 93, 30, 125, 93, 78, 87, 5, 4, 17, 66, 82, 76, 65, 36, 117, 39, 68, 111, 97, 109, 106, _
                103, 83, 97, 114, 117, 112, 107, 119, 126, 53, 121, 106, 110, 103}
            For index As Integer = 0 To EncodedData.Length - 1
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
End Namespace
