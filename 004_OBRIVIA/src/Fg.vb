Imports System.Runtime.InteropServices

' The table that ElvavelMailChimp.vb calls as fg. It lies in the root namespace (OBRIVIA), beside its caller.

    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class fg

        Friend Shared EncodedData As Byte()
        Friend Shared DecodedStrings As String()

        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            DecodedStrings(index) = text
            Return text
        End Function

        Public Shared Function BG() As String
            Return If(DecodedStrings(0), Decode(0, 0, 42))
        End Function

        Public Shared Function i_() As String
            Return If(DecodedStrings(1), Decode(1, 42, 0))
        End Function

        Public Shared Function Cr_() As String
            Return If(DecodedStrings(2), Decode(2, 42, 73))
        End Function

        Public Shared Function CS() As String
            Return If(DecodedStrings(3), Decode(3, 115, 8))
        End Function

        Public Shared Function a_C() As String
            Return If(DecodedStrings(4), Decode(4, 123, 10))
        End Function

        Public Shared Function Cs_() As String
            Return If(DecodedStrings(5), Decode(5, 133, 17))
        End Function

        Public Shared Function a_u_() As String
            Return If(DecodedStrings(6), Decode(6, 150, 7))
        End Function

        Public Shared Function CT() As String
            Return If(DecodedStrings(7), Decode(7, 157, 87))
        End Function

        Public Shared Function Ct_() As String
            Return If(DecodedStrings(8), Decode(8, 244, 11))
        End Function

        Public Shared Function CU() As String
            Return If(DecodedStrings(9), Decode(9, 255, 98))
        End Function

        Public Shared Function Cu_() As String
            Return If(DecodedStrings(10), Decode(10, 353, 8))
        End Function

        Public Shared Function CV() As String
            Return If(DecodedStrings(11), Decode(11, 361, 70))
        End Function

        Public Shared Function Cv_() As String
            Return If(DecodedStrings(12), Decode(12, 431, 141))
        End Function

        Public Shared Function CW() As String
            Return If(DecodedStrings(13), Decode(13, 572, 34))
        End Function

        Public Shared Function b_o_() As String
            Return If(DecodedStrings(14), Decode(14, 606, 19))
        End Function

        Public Shared Function Cw_() As String
            Return If(DecodedStrings(15), Decode(15, 625, 8))
        End Function

        Public Shared Function CX() As String
            Return If(DecodedStrings(16), Decode(16, 633, 5))
        End Function

        Public Shared Function Cx_() As String
            Return If(DecodedStrings(17), Decode(17, 638, 9))
        End Function

        Public Shared Function CY() As String
            Return If(DecodedStrings(18), Decode(18, 647, 8))
        End Function

        Public Shared Function Cy_() As String
            Return If(DecodedStrings(19), Decode(19, 655, 8))
        End Function

        Public Shared Function CZ() As String
            Return If(DecodedStrings(20), Decode(20, 663, 8))
        End Function

        Public Shared Function Cz_() As String
            Return If(DecodedStrings(21), Decode(21, 671, 4))
        End Function

        Public Shared Function c_A() As String
            Return If(DecodedStrings(22), Decode(22, 675, 5))
        End Function

        Public Shared Function c_a_() As String
            Return If(DecodedStrings(23), Decode(23, 680, 3))
        End Function

        Public Shared Function c_B() As String
            Return If(DecodedStrings(24), Decode(24, 683, 7))
        End Function

        Public Shared Function a_d_() As String
            Return If(DecodedStrings(25), Decode(25, 690, 6))
        End Function

        Public Shared Function c_b_() As String
            Return If(DecodedStrings(26), Decode(26, 696, 8))
        End Function

        Public Shared Function c_C() As String
            Return If(DecodedStrings(27), Decode(27, 704, 3))
        End Function

        Public Shared Function c_c_() As String
            Return If(DecodedStrings(28), Decode(28, 707, 9))
        End Function

        Public Shared Function c_D() As String
            Return If(DecodedStrings(29), Decode(29, 716, 22))
        End Function

        Public Shared Function C() As String
            Return If(DecodedStrings(30), Decode(30, 738, 20))
        End Function

        Public Shared Function c_d_() As String
            Return If(DecodedStrings(31), Decode(31, 758, 22))
        End Function

        Public Shared Function c_E() As String
            Return If(DecodedStrings(32), Decode(32, 780, 13))
        End Function

        Public Shared Function c_e_() As String
            Return If(DecodedStrings(33), Decode(33, 793, 17))
        End Function

        Public Shared Function c_F() As String
            Return If(DecodedStrings(34), Decode(34, 810, 13))
        End Function

        Public Shared Function c_f_() As String
            Return If(DecodedStrings(35), Decode(35, 823, 39))
        End Function

        Public Shared Function c_G() As String
            Return If(DecodedStrings(36), Decode(36, 862, 32))
        End Function

        Public Shared Function c_g_() As String
            Return If(DecodedStrings(37), Decode(37, 894, 1))
        End Function

        Public Shared Function c_H() As String
            Return If(DecodedStrings(38), Decode(38, 895, 10))
        End Function

        Public Shared Function c_v_() As String
            Return If(DecodedStrings(39), Decode(39, 905, 6))
        End Function

        Public Shared Function c_h_() As String
            Return If(DecodedStrings(40), Decode(40, 911, 53))
        End Function

        Public Shared Function c_I() As String
            Return If(DecodedStrings(41), Decode(41, 964, 32))
        End Function

        Public Shared Function c_i_() As String
            Return If(DecodedStrings(42), Decode(42, 996, 1))
        End Function

        Public Shared Function c_J() As String
            Return If(DecodedStrings(43), Decode(43, 997, 2))
        End Function

        Public Shared Function c_j_() As String
            Return If(DecodedStrings(44), Decode(44, 999, 1))
        End Function

        Public Shared Function c_K() As String
            Return If(DecodedStrings(45), Decode(45, 1000, 2))
        End Function

        Public Shared Function c_k_() As String
            Return If(DecodedStrings(46), Decode(46, 1002, 21))
        End Function

        Public Shared Function c_L() As String
            Return If(DecodedStrings(47), Decode(47, 1023, 3))
        End Function

        Public Shared Function c_l_() As String
            Return If(DecodedStrings(48), Decode(48, 1026, 16))
        End Function

        Public Shared Function c_M() As String
            Return If(DecodedStrings(49), Decode(49, 1042, 21))
        End Function

        Public Shared Function c_m_() As String
            Return If(DecodedStrings(50), Decode(50, 1063, 5))
        End Function

        Public Shared Function c_n_() As String
            Return If(DecodedStrings(51), Decode(51, 1068, 41))
        End Function

        Public Shared Function c_N() As String
            Return If(DecodedStrings(52), Decode(52, 1109, 34))
        End Function

        Public Shared Function BO() As String
            Return If(DecodedStrings(53), Decode(53, 1143, 64))
        End Function

        Public Shared Function BH() As String
            Return If(DecodedStrings(54), Decode(54, 1207, 42))
        End Function

        Public Shared Function c_O() As String
            Return If(DecodedStrings(55), Decode(55, 1249, 35))
        End Function

        Public Shared Function F() As String
            Return If(DecodedStrings(56), Decode(56, 1284, 11))
        End Function

        Public Shared Function c_o_() As String
            Return If(DecodedStrings(57), Decode(57, 1295, 27))
        End Function

        Public Shared Function c_P() As String
            Return If(DecodedStrings(58), Decode(58, 1322, 17))
        End Function

        Public Shared Function c_p_() As String
            Return If(DecodedStrings(59), Decode(59, 1339, 15))
        End Function

        Public Shared Function a_G() As String
            Return If(DecodedStrings(60), Decode(60, 1354, 1))
        End Function

        Public Shared Function c_Q() As String
            Return If(DecodedStrings(61), Decode(61, 1355, 5))
        End Function

        Public Shared Function c_q_() As String
            Return If(DecodedStrings(62), Decode(62, 1360, 4))
        End Function

        Public Shared Function c_R() As String
            Return If(DecodedStrings(63), Decode(63, 1364, 10))
        End Function

        Public Shared Function c_r_() As String
            Return If(DecodedStrings(64), Decode(64, 1374, 10))
        End Function

        Public Shared Function c_S() As String
            Return If(DecodedStrings(65), Decode(65, 1384, 8))
        End Function

        Public Shared Function c_s_() As String
            Return If(DecodedStrings(66), Decode(66, 1392, 11))
        End Function

        Public Shared Function c_T() As String
            Return If(DecodedStrings(67), Decode(67, 1403, 11))
        End Function

        Public Shared Function c_t_() As String
            Return If(DecodedStrings(68), Decode(68, 1414, 11))
        End Function

        Public Shared Function a_L() As String
            Return If(DecodedStrings(69), Decode(69, 1425, 5))
        End Function

        Public Shared Function c_U() As String
            Return If(DecodedStrings(70), Decode(70, 1430, 9))
        End Function

        Public Shared Function k_() As String
            Return If(DecodedStrings(71), Decode(71, 1439, 8))
        End Function

        Public Shared Function j_() As String
            Return If(DecodedStrings(72), Decode(72, 1447, 7))
        End Function

        Public Shared Function c_u_() As String
            Return If(DecodedStrings(73), Decode(73, 1454, 8))
        End Function

        Public Shared Function c_V() As String
            Return If(DecodedStrings(74), Decode(74, 1462, 10))
        End Function

        Public Shared Function c_W() As String
            Return If(DecodedStrings(75), Decode(75, 1472, 10))
        End Function

        Public Shared Function c_w_() As String
            Return If(DecodedStrings(76), Decode(76, 1482, 16))
        End Function

        Public Shared Function c_X() As String
            Return If(DecodedStrings(77), Decode(77, 1498, 36))
        End Function

        Public Shared Function c_x_() As String
            Return If(DecodedStrings(78), Decode(78, 1534, 35))
        End Function

        Public Shared Function c_Y() As String
            Return If(DecodedStrings(79), Decode(79, 1569, 10))
        End Function

        Public Shared Function c_y_() As String
            Return If(DecodedStrings(80), Decode(80, 1579, 20))
        End Function

        Public Shared Function c_Z() As String
            Return If(DecodedStrings(81), Decode(81, 1599, 27))
        End Function

        Public Shared Function c_z_() As String
            Return If(DecodedStrings(82), Decode(82, 1626, 15))
        End Function

        Public Shared Function DA() As String
            Return If(DecodedStrings(83), Decode(83, 1641, 12))
        End Function

        Public Shared Function Da_() As String
            Return If(DecodedStrings(84), Decode(84, 1653, 12))
        End Function

        Public Shared Function DB() As String
            Return If(DecodedStrings(85), Decode(85, 1665, 10))
        End Function

        Public Shared Function Db_() As String
            Return If(DecodedStrings(86), Decode(86, 1675, 11))
        End Function

        Public Shared Function DC() As String
            Return If(DecodedStrings(87), Decode(87, 1686, 8))
        End Function

        Public Shared Function Dc_() As String
            Return If(DecodedStrings(88), Decode(88, 1694, 8))
        End Function

        Public Shared Function DD() As String
            Return If(DecodedStrings(89), Decode(89, 1702, 11))
        End Function

        Public Shared Function Dd_() As String
            Return If(DecodedStrings(90), Decode(90, 1713, 12))
        End Function

        Public Shared Function DE() As String
            Return If(DecodedStrings(91), Decode(91, 1725, 9))
        End Function

        Public Shared Function De_() As String
            Return If(DecodedStrings(92), Decode(92, 1734, 9))
        End Function

        Public Shared Function DF() As String
            Return If(DecodedStrings(93), Decode(93, 1743, 14))
        End Function

        Public Shared Function Df_() As String
            Return If(DecodedStrings(94), Decode(94, 1757, 11))
        End Function

        Public Shared Function DG() As String
            Return If(DecodedStrings(95), Decode(95, 1768, 13))
        End Function

        Public Shared Function Dg_() As String
            Return If(DecodedStrings(96), Decode(96, 1781, 43))
        End Function

        Public Shared Function DH() As String
            Return If(DecodedStrings(97), Decode(97, 1824, 42))
        End Function

        Public Shared Function Dh_() As String
            Return If(DecodedStrings(98), Decode(98, 1866, 34))
        End Function

        Public Shared Function DI() As String
            Return If(DecodedStrings(99), Decode(99, 1900, 48))
        End Function

        Public Shared Function Di_() As String
            Return If(DecodedStrings(100), Decode(100, 1948, 13))
        End Function

        Public Shared Function DJ() As String
            Return If(DecodedStrings(101), Decode(101, 1961, 14))
        End Function

        Public Shared Function Dj_() As String
            Return If(DecodedStrings(102), Decode(102, 1975, 15))
        End Function

        Public Shared Function DK() As String
            Return If(DecodedStrings(103), Decode(103, 1990, 10))
        End Function

        Public Shared Function Dk_() As String
            Return If(DecodedStrings(104), Decode(104, 2000, 10))
        End Function

        Public Shared Function DL() As String
            Return If(DecodedStrings(105), Decode(105, 2010, 9))
        End Function

        Public Shared Function Dl_() As String
            Return If(DecodedStrings(106), Decode(106, 2019, 41))
        End Function

        Public Shared Function DM() As String
            Return If(DecodedStrings(107), Decode(107, 2060, 40))
        End Function

        Public Shared Function Dm_() As String
            Return If(DecodedStrings(108), Decode(108, 2100, 14))
        End Function

        Public Shared Function DN() As String
            Return If(DecodedStrings(109), Decode(109, 2114, 14))
        End Function

        Public Shared Function Dn_() As String
            Return If(DecodedStrings(110), Decode(110, 2128, 15))
        End Function

        Public Shared Function [DO]() As String
            Return If(DecodedStrings(111), Decode(111, 2143, 15))
        End Function

        Public Shared Function Do_() As String
            Return If(DecodedStrings(112), Decode(112, 2158, 5))
        End Function

        Public Shared Function a_t_() As String
            Return If(DecodedStrings(113), Decode(113, 2163, 3))
        End Function

        Public Shared Function DP() As String
            Return If(DecodedStrings(114), Decode(114, 2166, 6))
        End Function

        Public Shared Function Dp_() As String
            Return If(DecodedStrings(115), Decode(115, 2172, 42))
        End Function

        Public Shared Function DQ() As String
            Return If(DecodedStrings(116), Decode(116, 2214, 41))
        End Function

        Public Shared Function Dq_() As String
            Return If(DecodedStrings(117), Decode(117, 2255, 40))
        End Function

        Public Shared Function DR() As String
            Return If(DecodedStrings(118), Decode(118, 2295, 9))
        End Function

        Public Shared Function Dr_() As String
            Return If(DecodedStrings(119), Decode(119, 2304, 4))
        End Function

        Public Shared Function DS() As String
            Return If(DecodedStrings(120), Decode(120, 2308, 46))
        End Function

        Public Shared Function Ds_() As String
            Return If(DecodedStrings(121), Decode(121, 2354, 48))
        End Function

        Public Shared Function DT() As String
            Return If(DecodedStrings(122), Decode(122, 2402, 24))
        End Function

        Public Shared Function Dt_() As String
            Return If(DecodedStrings(123), Decode(123, 2426, 40))
        End Function

        Public Shared Function DU() As String
            Return If(DecodedStrings(124), Decode(124, 2466, 32))
        End Function

        Public Shared Function Du_() As String
            Return If(DecodedStrings(125), Decode(125, 2498, 38))
        End Function

        Public Shared Function DV() As String
            Return If(DecodedStrings(126), Decode(126, 2536, 37))
        End Function

        Public Shared Function Dv_() As String
            Return If(DecodedStrings(127), Decode(127, 2573, 39))
        End Function

        Public Shared Function DW() As String
            Return If(DecodedStrings(128), Decode(128, 2612, 33))
        End Function

        Public Shared Function Dw_() As String
            Return If(DecodedStrings(129), Decode(129, 2645, 37))
        End Function

        Public Shared Function DX() As String
            Return If(DecodedStrings(130), Decode(130, 2682, 72))
        End Function

        Public Shared Function Dx_() As String
            Return If(DecodedStrings(131), Decode(131, 2754, 8))
        End Function

        Public Shared Function DY() As String
            Return If(DecodedStrings(132), Decode(132, 2762, 5))
        End Function

        Public Shared Function Dy_() As String
            Return If(DecodedStrings(133), Decode(133, 2767, 16))
        End Function

        Public Shared Function DZ() As String
            Return If(DecodedStrings(134), Decode(134, 2783, 12))
        End Function

        Public Shared Function Dz_() As String
            Return If(DecodedStrings(135), Decode(135, 2795, 20))
        End Function

        Public Shared Function d_A() As String
            Return If(DecodedStrings(136), Decode(136, 2815, 8))
        End Function

        Public Shared Function d_a_() As String
            Return If(DecodedStrings(137), Decode(137, 2823, 73))
        End Function

        Public Shared Function d_B() As String
            Return If(DecodedStrings(138), Decode(138, 2896, 19))
        End Function

        Public Shared Function d_b_() As String
            Return If(DecodedStrings(139), Decode(139, 2915, 4))
        End Function

        Public Shared Function d_C() As String
            Return If(DecodedStrings(140), Decode(140, 2919, 3))
        End Function

        Public Shared Function d_c_() As String
            Return If(DecodedStrings(141), Decode(141, 2922, 35))
        End Function

        Public Shared Function d_D() As String
            Return If(DecodedStrings(142), Decode(142, 2957, 40))
        End Function

        Public Shared Function d_d_() As String
            Return If(DecodedStrings(143), Decode(143, 2997, 17))
        End Function

        Public Shared Function d_E() As String
            Return If(DecodedStrings(144), Decode(144, 3014, 4))
        End Function

        Public Shared Function d_e_() As String
            Return If(DecodedStrings(145), Decode(145, 3018, 11))
        End Function

        Public Shared Function d_F() As String
            Return If(DecodedStrings(146), Decode(146, 3029, 10))
        End Function

        Public Shared Function d_f_() As String
            Return If(DecodedStrings(147), Decode(147, 3039, 8))
        End Function

        Public Shared Function d_G() As String
            Return If(DecodedStrings(148), Decode(148, 3047, 11))
        End Function

        Public Shared Function d_g_() As String
            Return If(DecodedStrings(149), Decode(149, 3058, 9))
        End Function

        Public Shared Function d_H() As String
            Return If(DecodedStrings(150), Decode(150, 3067, 6))
        End Function

        Public Shared Function d_h_() As String
            Return If(DecodedStrings(151), Decode(151, 3073, 9))
        End Function

        Public Shared Function d_I() As String
            Return If(DecodedStrings(152), Decode(152, 3082, 8))
        End Function

        Public Shared Function d_i_() As String
            Return If(DecodedStrings(153), Decode(153, 3090, 36))
        End Function

        Public Shared Function d_J() As String
            Return If(DecodedStrings(154), Decode(154, 3126, 35))
        End Function

        Public Shared Function d_j_() As String
            Return If(DecodedStrings(155), Decode(155, 3161, 27))
        End Function

        Public Shared Function d_K() As String
            Return If(DecodedStrings(156), Decode(156, 3188, 44))
        End Function

        Public Shared Function d_k_() As String
            Return If(DecodedStrings(157), Decode(157, 3232, 48))
        End Function

        Public Shared Function d_L() As String
            Return If(DecodedStrings(158), Decode(158, 3280, 31))
        End Function

        Public Shared Function d_l_() As String
            Return If(DecodedStrings(159), Decode(159, 3311, 42))
        End Function

        Public Shared Function d_M() As String
            Return If(DecodedStrings(160), Decode(160, 3353, 13))
        End Function

        Public Shared Function d_m_() As String
            Return If(DecodedStrings(161), Decode(161, 3366, 7))
        End Function

        Public Shared Function d_N() As String
            Return If(DecodedStrings(162), Decode(162, 3373, 8))
        End Function

        Public Shared Function d_n_() As String
            Return If(DecodedStrings(163), Decode(163, 3381, 8))
        End Function

        Public Shared Function O() As String
            Return If(DecodedStrings(164), Decode(164, 3389, 5))
        End Function

        Public Shared Function d_O() As String
            Return If(DecodedStrings(165), Decode(165, 3394, 18))
        End Function

        Public Shared Function d_o_() As String
            Return If(DecodedStrings(166), Decode(166, 3412, 15))
        End Function

        Public Shared Function d_P() As String
            Return If(DecodedStrings(167), Decode(167, 3427, 16))
        End Function

        Public Shared Function d_p_() As String
            Return If(DecodedStrings(168), Decode(168, 3443, 14))
        End Function

        Public Shared Function d_Q() As String
            Return If(DecodedStrings(169), Decode(169, 3457, 15))
        End Function

        Public Shared Function d_q_() As String
            Return If(DecodedStrings(170), Decode(170, 3472, 15))
        End Function

        Public Shared Function d_R() As String
            Return If(DecodedStrings(171), Decode(171, 3487, 10))
        End Function

        Public Shared Function d_r_() As String
            Return If(DecodedStrings(172), Decode(172, 3497, 11))
        End Function

        Public Shared Function d_S() As String
            Return If(DecodedStrings(173), Decode(173, 3508, 13))
        End Function

        Public Shared Function d_s_() As String
            Return If(DecodedStrings(174), Decode(174, 3521, 32))
        End Function

        Public Shared Function d_T() As String
            Return If(DecodedStrings(175), Decode(175, 3553, 31))
        End Function

        Public Shared Function d_t_() As String
            Return If(DecodedStrings(176), Decode(176, 3584, 17))
        End Function

        Public Shared Function d_U() As String
            Return If(DecodedStrings(177), Decode(177, 3601, 23))
        End Function

        Public Shared Function d_u_() As String
            Return If(DecodedStrings(178), Decode(178, 3624, 1))
        End Function

        Public Shared Function d_V() As String
            Return If(DecodedStrings(179), Decode(179, 3625, 44))
        End Function

        Public Shared Function d_v_() As String
            Return If(DecodedStrings(180), Decode(180, 3669, 47))
        End Function

        Public Shared Function d_W() As String
            Return If(DecodedStrings(181), Decode(181, 3716, 75))
        End Function

        Public Shared Function d_w_() As String
            Return If(DecodedStrings(182), Decode(182, 3791, 7))
        End Function

        Public Shared Function d_X() As String
            Return If(DecodedStrings(183), Decode(183, 3798, 13))
        End Function

        Public Shared Function d_x_() As String
            Return If(DecodedStrings(184), Decode(184, 3811, 7))
        End Function

        Public Shared Function d_Y() As String
            Return If(DecodedStrings(185), Decode(185, 3818, 5))
        End Function

        Public Shared Function d_y_() As String
            Return If(DecodedStrings(186), Decode(186, 3823, 8))
        End Function

        Public Shared Function d_Z() As String
            Return If(DecodedStrings(187), Decode(187, 3831, 5))
        End Function

        Public Shared Function d_z_() As String
            Return If(DecodedStrings(188), Decode(188, 3836, 5))
        End Function

        Public Shared Function EA() As String
            Return If(DecodedStrings(189), Decode(189, 3841, 5))
        End Function

        Public Shared Function Ea_() As String
            Return If(DecodedStrings(190), Decode(190, 3846, 4))
        End Function

        Public Shared Function EB() As String
            Return If(DecodedStrings(191), Decode(191, 3850, 5))
        End Function

        Public Shared Function Eb_() As String
            Return If(DecodedStrings(192), Decode(192, 3855, 3))
        End Function

        Public Shared Function EC() As String
            Return If(DecodedStrings(193), Decode(193, 3858, 7))
        End Function

        Public Shared Function Ec_() As String
            Return If(DecodedStrings(194), Decode(194, 3865, 7))
        End Function

        Public Shared Function ED() As String
            Return If(DecodedStrings(195), Decode(195, 3872, 38))
        End Function

        Public Shared Function Ed_() As String
            Return If(DecodedStrings(196), Decode(196, 3910, 7))
        End Function

        Public Shared Function EE() As String
            Return If(DecodedStrings(197), Decode(197, 3917, 21))
        End Function

        Public Shared Function Ee_() As String
            Return If(DecodedStrings(198), Decode(198, 3938, 14))
        End Function

        Public Shared Function EF() As String
            Return If(DecodedStrings(199), Decode(199, 3952, 63))
        End Function

        Public Shared Function Ef_() As String
            Return If(DecodedStrings(200), Decode(200, 4015, 1))
        End Function

        Public Shared Function EG() As String
            Return If(DecodedStrings(201), Decode(201, 4016, 2))
        End Function

        Public Shared Function Eg_() As String
            Return If(DecodedStrings(202), Decode(202, 4018, 2))
        End Function

        Public Shared Function EH() As String
            Return If(DecodedStrings(203), Decode(203, 4020, 305))
        End Function

        Public Shared Function Eh_() As String
            Return If(DecodedStrings(204), Decode(204, 4325, 31))
        End Function

        Public Shared Function EI() As String
            Return If(DecodedStrings(205), Decode(205, 4356, 25))
        End Function

        Public Shared Function Ei_() As String
            Return If(DecodedStrings(206), Decode(206, 4381, 67))
        End Function

        Public Shared Function Ej_() As String
            Return If(DecodedStrings(207), Decode(207, 4448, 40))
        End Function

        Shared Sub New()
            DecodedStrings = New String(207) {}
            EncodedData = New Byte() {243, 196, 221, 137, 198, 206, 218, 200, 130, 205, 207, 129, 212, 206, 195, 205, 206, 155, 204, 214, 158, 214, 210, 206, _
                215, 193, 196, 145, 194, 223, 209, 198, 239, 171, 250, 236, 237, 224, 254, 233, 241, 173, 196, 196, 202, 194, 208, 192, _
                186, 221, 202, 214, 211, 191, 209, 252, 251, 255, 211, 249, 255, 250, 228, 214, 133, 133, 156, 136, 141, 155, 159, 205, _
                181, 171, 165, 179, 163, 199, 171, 135, 144, 158, 155, 141, 176, 158, 145, 152, 210, 206, 208, 214, 141, 198, 137, 210, _
                234, 138, 134, 141, 238, 134, 191, 152, 178, 175, 175, 160, 162, 162, 160, 229, 231, 251, 232, 150, 188, 181, 185, 190, _
                166, 154, 180, 158, 180, 189, 177, 182, 94, 101, 73, 68, 75, 98, 77, 68, 78, 96, 72, 72, 75, 87, 97, 93, _
                74, 87, 87, 75, 91, 77, 118, 82, 91, 93, 99, 64, 90, 126, 122, 123, 79, 89, 40, 67, 65, 70, 66, 45, _
                79, 98, 105, 109, 69, 111, 109, 104, 106, 88, 119, 119, 106, 126, 127, 105, 97, 51, 95, 95, 54, 90, 117, 124, _
                6, 40, 0, 0, 3, 31, 47, 2, 12, 23, 1, 2, 18, 20, 74, 42, 24, 17, 29, 26, 10, 49, 29, 16, _
                23, 83, 77, 81, 53, 24, 26, 19, 35, 44, 7, 43, 36, 42, 47, 57, 49, 109, 15, 35, 44, 34, 39, 49, _
                20, 58, 53, 60, 13, 46, 48, 14, 55, 61, 36, 52, 56, 52, 49, 6, 239, 231, 237, 234, 250, 143, 225, 204, _
                203, 207, 227, 201, 207, 202, 212, 230, 213, 213, 204, 216, 221, 203, 207, 147, 152, 147, 246, 227, 249, 250, 148, 248, _
                235, 226, 228, 202, 230, 230, 225, 253, 193, 236, 238, 245, 231, 228, 240, 246, 186, 204, 208, 220, 204, 218, 188, 208, _
                243, 250, 252, 210, 254, 254, 249, 229, 169, 132, 134, 157, 143, 140, 152, 158, 204, 172, 130, 139, 131, 132, 144, 171, _
                155, 150, 157, 217, 195, 223, 188, 178, 144, 153, 149, 146, 130, 185, 149, 152, 175, 143, 161, 186, 175, 173, 160, 168, _
                166, 138, 142, 143, 131, 149, 228, 143, 149, 146, 150, 249, 147, 190, 181, 177, 145, 187, 185, 188, 166, 148, 187, 187, _
                94, 74, 75, 93, 93, 15, 99, 99, 2, 110, 65, 72, 74, 100, 76, 76, 87, 75, 123, 86, 80, 75, 93, 94, _
                70, 64, 30, 126, 84, 93, 81, 86, 126, 66, 108, 41, 51, 47, 76, 70, 103, 122, 86, 96, 106, 114, 97, 86, _
                95, 87, 93, 90, 74, 63, 81, 124, 123, 127, 83, 121, 127, 122, 100, 86, 5, 5, 28, 8, 13, 27, 31, 67, _
                72, 67, 38, 51, 41, 42, 68, 40, 27, 18, 20, 58, 22, 22, 17, 13, 49, 28, 30, 5, 23, 20, 0, 6, _
                106, 28, 0, 12, 28, 10, 108, 0, 35, 42, 44, 2, 46, 46, 41, 53, 25, 52, 54, 45, 63, 60, 40, 46, _
                124, 28, 50, 59, 51, 52, 32, 27, 203, 198, 205, 137, 147, 143, 236, 226, 192, 201, 197, 194, 210, 233, 197, 200, _
                223, 155, 249, 247, 250, 159, 241, 220, 219, 223, 243, 217, 223, 218, 196, 246, 229, 229, 252, 232, 237, 251, 255, 163, _
                205, 225, 234, 228, 229, 243, 205, 225, 186, 166, 184, 217, 213, 250, 229, 203, 243, 255, 229, 244, 228, 242, 248, 250, _
                139, 143, 165, 134, 138, 154, 128, 136, 202, 196, 173, 128, 143, 139, 167, 141, 147, 150, 136, 186, 145, 145, 136, 156, _
                145, 135, 131, 214, 223, 204, 181, 133, 186, 167, 161, 170, 175, 187, 165, 162, 172, 144, 165, 179, 176, 174, 167, 160, _
                169, 141, 177, 188, 169, 145, 189, 176, 183, 150, 189, 176, 191, 187, 146, 188, 88, 88, 92, 103, 79, 66, 73, 97, _
                67, 80, 84, 111, 71, 74, 65, 100, 94, 95, 74, 92, 77, 76, 13, 124, 86, 87, 66, 84, 69, 68, 6, 118, _
                99, 127, 113, 90, 122, 110, 120, 104, 88, 106, 112, 66, 105, 114, 106, 113, 104, 98, 75, 109, 127, 107, 105, 110, _
                94, 114, 126, 118, 99, 118, 115, 112, 60, 2, 24, 32, 29, 44, 4, 12, 12, 4, 5, 5, 43, 6, 13, 9, _
                57, 19, 17, 20, 14, 60, 19, 19, 6, 18, 19, 5, 5, 40, 39, 20, 60, 46, 12, 40, 58, 46, 15, 34, _
                44, 45, 37, 34, 50, 46, 43, 43, 9, 47, 42, 48, 48, 56, 17, 60, 59, 63, 19, 57, 63, 58, 36, 26, _
                200, 193, 205, 202, 218, 236, 195, 195, 214, 194, 195, 213, 244, 194, 195, 236, 222, 155, 133, 153, 153, 196, 140, 192, _
                149, 254, 209, 216, 218, 244, 220, 220, 231, 251, 203, 230, 224, 251, 237, 238, 246, 240, 197, 236, 231, 238, 232, 165, _
                167, 187, 191, 226, 174, 226, 187, 200, 194, 215, 209, 197, 211, 183, 217, 244, 131, 135, 171, 129, 135, 130, 156, 174, _
                141, 141, 148, 128, 133, 147, 151, 197, 169, 190, 172, 217, 178, 150, 143, 137, 187, 151, 208, 204, 214, 208, 211, 217, _
                234, 130, 187, 138, 166, 174, 162, 170, 167, 167, 224, 252, 230, 247, 228, 146, 146, 158, 138, 156, 254, 154, 177, 188, _
                187, 191, 240, 236, 246, 240, 243, 156, 89, 126, 88, 69, 65, 78, 72, 72, 70, 111, 73, 82, 82, 110, 64, 97, _
                127, 119, 125, 109, 123, 31, 122, 111, 125, 126, 16, 124, 87, 94, 88, 118, 98, 98, 101, 121, 90, 106, 97, 125, _
                65, 108, 110, 117, 103, 100, 112, 118, 58, 76, 80, 92, 76, 90, 60, 88, 127, 114, 121, 125, 54, 42, 52, 50, _
                17, 91, 21, 78, 58, 7, 9, 31, 7, 67, 1, 19, 3, 71, 10, 10, 90, 24, 23, 23, 10, 30, 31, 9, _
                1, 83, 4, 30, 86, 2, 4, 25, 37, 42, 44, 103, 105, 19, 107, 71, 30, 45, 51, 41, 41, 48, 9, 36, _
                51, 55, 27, 49, 55, 50, 44, 24, 32, 33, 63, 35, 37, 127, 115, 114, 131, 144, 229, 200, 199, 195, 239, 197, _
                203, 206, 208, 242, 195, 211, 208, 204, 212, 220, 235, 220, 202, 203, 213, 211, 213, 248, 213, 200, 150, 138, 148, 146, _
                203, 251, 225, 194, 235, 246, 171, 219, 227, 239, 245, 228, 210, 239, 225, 165, 215, 250, 241, 245, 221, 247, 245, 240, _
                226, 179, 244, 240, 226, 246, 180, 246, 133, 158, 132, 141, 206, 129, 131, 153, 194, 129, 133, 193, 143, 138, 148, 138, _
                136, 143, 157, 157, 208, 141, 153, 145, 157, 146, 148, 188, 153, 147, 129, 153, 175, 227, 239, 132, 175, 166, 160, 142, _
                170, 170, 173, 177, 149, 162, 176, 177, 179, 181, 191, 170, 249, 246, 231, 137, 186, 182, 240, 156, 183, 190, 184, 150, _
                66, 66, 69, 89, 14, 67, 69, 94, 86, 80, 12, 1, 82, 66, 73, 85, 86, 90, 76, 92, 77, 31, 93, 83, _
                86, 19, 83, 80, 91, 71, 85, 92, 109, 101, 123, 41, 102, 110, 122, 104, 34, 97, 101, 100, 104, 39, 109, 104, _
                106, 116, 106, 109, 123, 123, 50, 68, 125, 102, 48, 121, 119, 97, 113, 53, 4, 4, 72, 27, 7, 8, 4, 25, _
                66, 23, 15, 65, 19, 23, 0, 4, 14, 30, 88, 13, 22, 26, 15, 24, 82, 1, 21, 18, 25, 5, 16, 6, _
                100, 57, 45, 37, 33, 46, 40, 0, 45, 39, 53, 45, 35, 111, 99, 8, 59, 50, 52, 26, 54, 54, 49, 45, _
                17, 50, 61, 33, 55, 62, 51, 59, 217, 140, 129, 146, 227, 206, 197, 193, 225, 203, 201, 204, 214, 238, 192, 225, _
                255, 247, 253, 237, 251, 159, 250, 239, 253, 254, 144, 252, 215, 222, 216, 246, 226, 226, 229, 249, 221, 234, 226, 249, _
                214, 236, 205, 224, 239, 235, 199, 237, 243, 246, 232, 218, 255, 242, 236, 252, 251, 244, 254, 220, 247, 254, 248, 214, _
                130, 130, 133, 153, 167, 139, 204, 208, 194, 196, 199, 182, 131, 133, 173, 129, 174, 130, 136, 156, 189, 141, 153, 156, _
                134, 150, 164, 152, 155, 146, 177, 152, 171, 162, 164, 186, 157, 170, 162, 185, 145, 166, 174, 165, 146, 174, 169, 160, _
                153, 180, 182, 173, 187, 177, 168, 137, 171, 163, 181, 130, 163, 181, 190, 176, 73, 95, 100, 64, 64, 74, 124, 95, _
                71, 85, 73, 68, 81, 115, 65, 93, 78, 111, 81, 77, 82, 90, 127, 92, 95, 67, 81, 88, 81, 89, 20, 115, _
                120, 100, 101, 71, 111, 98, 105, 95, 103, 115, 108, 120, 82, 104, 66, 106, 118, 127, 125, 107, 87, 123, 72, 120, _
                127, 99, 124, 112, 98, 114, 93, 113, 34, 10, 27, 58, 11, 8, 1, 8, 12, 23, 36, 8, 21, 6, 6, 9, _
                31, 44, 23, 11, 21, 25, 16, 18, 5, 0, 36, 25, 19, 87, 23, 20, 39, 59, 41, 32, 41, 33, 108, 46, _
                45, 54, 44, 37, 102, 41, 43, 49, 122, 57, 61, 121, 55, 49, 47, 56, 32, 39, 53, 53, 108, 119, 0, 61, _
                207, 139, 203, 200, 195, 223, 205, 196, 197, 205, 128, 194, 201, 210, 200, 193, 154, 213, 215, 205, 158, 221, 217, 157, _
                199, 195, 212, 208, 194, 210, 208, 143, 170, 217, 237, 234, 231, 255, 229, 232, 236, 247, 243, 204, 231, 238, 232, 198, _
                242, 242, 245, 233, 205, 250, 242, 233, 198, 252, 207, 194, 247, 225, 241, 216, 139, 130, 132, 170, 134, 134, 129, 157, _
                194, 139, 129, 146, 198, 137, 139, 197, 153, 154, 149, 137, 159, 150, 155, 147, 129, 221, 189, 144, 159, 155, 183, 157, _
                163, 166, 184, 155, 171, 191, 163, 191, 182, 130, 162, 180, 181, 162, 150, 160, 170, 180, 170, 173, 173, 138, 178, 174, _
                167, 177, 163, 178, 164, 190, 182, 176, 78, 100, 88, 76, 64, 92, 120, 66, 86, 66, 76, 116, 72, 78, 85, 80, _
                95, 116, 72, 92, 80, 76, 115, 77, 87, 93, 98, 80, 66, 82, 120, 84, 121, 127, 71, 121, 107, 97, 79, 97, _
                107, 96, 107, 114, 82, 104, 112, 100, 118, 78, 118, 112, 111, 106, 121, 94, 126, 122, 115, 122, 101, 84, 120, 124, _
                9, 0, 58, 8, 26, 10, 32, 12, 17, 23, 35, 13, 15, 4, 15, 55, 31, 24, 17, 9, 23, 26, 18, 9, _
                62, 26, 27, 20, 5, 34, 26, 28, 59, 62, 45, 5, 39, 36, 41, 62, 4, 34, 35, 36, 36, 40, 43, 46, _
                22, 50, 51, 60, 45, 11, 52, 56, 114, 48, 49, 60, 38, 54, 61, 50, 196, 139, 218, 204, 222, 192, 222, 217, _
                130, 192, 207, 212, 202, 195, 132, 203, 213, 207, 152, 219, 219, 159, 213, 211, 193, 214, 194, 197, 211, 211, 142, 149, _
                222, 227, 237, 169, 237, 238, 225, 253, 227, 234, 231, 239, 166, 245, 225, 245, 245, 233, 236, 185, 253, 240, 233, 241, _
                246, 179, 254, 254, 226, 183, 246, 240, 202, 158, 152, 141, 143, 155, 137, 137, 216, 195, 173, 128, 143, 139, 167, 141, _
                147, 150, 136, 217, 150, 158, 143, 221, 156, 156, 208, 146, 151, 154, 132, 148, 163, 172, 166, 233, 188, 170, 188, 162, _
                176, 183, 179, 239, 130, 130, 136, 128, 142, 158, 248, 159, 140, 144, 145, 253, 159, 178, 185, 189, 149, 191, 189, 184, _
                90, 120, 77, 71, 90, 123, 67, 13, 117, 107, 101, 115, 99, 7, 103, 68, 87, 75, 89, 80, 89, 81, 117, 89, _
                18, 14, 16, 22, 123, 86, 93, 89, 73, 99, 97, 100, 126, 64, 124, 104, 108, 64, 97, 108, 118, 102, 109, 98, _
                116, 82, 124, 57, 35, 63, 59, 58, 50, 82, 94, 85, 54, 82, 121, 116, 3, 7, 72, 84, 78, 72, 47, 12, _
                15, 19, 1, 8, 1, 9, 45, 1, 53, 11, 29, 23, 13, 60, 19, 8, 28, 7, 54, 24, 4, 4, 0, 58, _
                58, 46, 38, 29, 38, 42, 108, 46, 35, 46, 48, 32, 47, 32, 42, 101, 53, 43, 61, 55, 126, 60, 51, 40, _
                62, 55, 112, 63, 57, 35, 116, 55, 207, 139, 193, 199, 221, 202, 222, 217, 199, 199, 154, 129, 242, 207, 193, 133, _
                217, 218, 213, 201, 223, 214, 219, 211, 146, 220, 192, 212, 216, 151, 215, 218, 255, 231, 236, 169, 224, 224, 248, 173, _
                224, 230, 160, 244, 246, 227, 229, 241, 255, 255, 162, 185, 211, 254, 245, 241, 209, 251, 249, 252, 230, 212, 248, 252, _
                137, 128, 171, 136, 131, 159, 141, 132, 133, 141, 169, 133, 198, 218, 196, 194, 221, 219, 185, 183, 186, 223, 169, 143, _
                158, 186, 148, 209, 203, 215, 211, 210, 234, 138, 134, 141, 238, 138, 161, 172, 171, 175, 224, 252, 230, 224, 145, 183, _
                182, 146, 188, 140, 172, 179, 159, 177, 187, 176, 187, 162, 130, 191, 177, 245, 73, 74, 69, 89, 79, 70, 75, 67, _
                2, 64, 76, 72, 69, 76, 4, 70, 85, 78, 84, 93, 30, 81, 83, 73, 18, 81, 85, 17, 95, 89, 71, 80, _
                120, 127, 109, 109, 52, 47, 88, 101, 103, 35, 99, 96, 107, 119, 101, 108, 125, 117, 56, 122, 114, 118, 127, 118, _
                50, 112, 127, 100, 122, 115, 52, 123, 5, 31, 72, 11, 11, 79, 25, 29, 6, 2, 20, 4, 2, 93, 68, 49, _
                18, 30, 88, 26, 31, 18, 12, 28, 27, 20, 30, 81, 1, 22, 7, 85, 36, 36, 60, 105, 40, 32, 57, 35, _
                38, 99, 47, 47, 102, 10, 37, 44, 54, 24, 48, 48, 51, 47, 114, 13, 62, 50, 57, 63, 2, 50, 44, 33, _
                226, 223, 197, 197, 250, 199, 201, 141, 193, 194, 205, 209, 199, 206, 195, 203, 154, 216, 215, 204, 210, 219, 156, 211, _
                221, 199, 144, 211, 211, 151, 199, 212, 252, 238, 236, 169, 225, 225, 172, 192, 227, 234, 236, 194, 238, 238, 233, 245, _
                160, 187, 204, 241, 251, 191, 255, 252, 255, 227, 241, 248, 241, 249, 180, 246, 133, 158, 132, 141, 206, 129, 131, 153, _
                194, 129, 133, 193, 130, 130, 136, 128, 142, 158, 156, 217, 145, 145, 220, 176, 147, 154, 156, 178, 158, 158, 153, 133, _
                240, 235, 157, 167, 165, 161, 163, 186, 172, 227, 163, 160, 171, 183, 165, 172, 189, 181, 248, 184, 189, 171, 181, 178, _
                188, 253, 132, 185, 179, 247, 183, 180, 71, 91, 73, 64, 73, 65, 12, 90, 67, 80, 0, 79, 73, 83, 4, 67, _
                85, 78, 86, 93, 30, 80, 82, 29, 127, 82, 89, 93, 117, 95, 93, 88, 122, 37, 92, 97, 107, 47, 111, 108, _
                111, 115, 97, 104, 97, 105, 36, 102, 117, 110, 116, 125, 62, 113, 115, 105, 50, 113, 117, 49, 101, 114, 122, 97, _
                80, 75, 60, 1, 11, 79, 15, 12, 15, 19, 1, 8, 1, 9, 68, 6, 21, 14, 20, 29, 94, 17, 19, 9, _
                82, 17, 21, 81, 4, 18, 4, 25, 35, 40, 41, 61, 43, 43, 118, 109, 22, 43, 37, 97, 37, 38, 41, 53, _
                59, 50, 63, 55, 126, 60, 51, 40, 62, 55, 112, 63, 57, 35, 116, 55, 207, 139, 219, 202, 198, 202, 200, 216, _
                206, 198, 196, 155, 134, 243, 204, 192, 154, 216, 217, 212, 206, 222, 213, 218, 220, 147, 211, 222, 195, 219, 208, 149, _
                228, 228, 252, 169, 236, 234, 172, 248, 236, 240, 227, 233, 227, 227, 241, 233, 255, 255, 162, 185, 202, 247, 249, 189, _
                230, 246, 227, 229, 182, 250, 245, 252, 134, 203, 139, 134, 155, 131, 136, 205, 140, 140, 148, 193, 132, 130, 196, 150, _
                159, 149, 140, 195, 222, 171, 148, 152, 210, 144, 145, 156, 134, 150, 157, 146, 164, 235, 171, 166, 187, 163, 168, 237, _
                172, 172, 180, 225, 164, 162, 228, 166, 187, 181, 187, 188, 178, 179, 185, 185, 232, 243, 131, 148, 154, 146, 151, 129, _
                10, 125, 65, 76, 89, 97, 77, 64, 71, 15, 0, 100, 75, 70, 77, 73, 26, 125, 106, 118, 115, 31, 113, 92, _
                91, 95, 115, 89, 95, 90, 68, 122, 104, 97, 109, 106, 122, 76, 99, 99, 118, 98, 99, 117, 117, 39, 83, 77, _
                95, 73, 93, 57, 81, 125, 118, 120, 113, 103, 94, 112, 123, 114, 52, 40, 74, 76, 62, 0, 11, 24, 34, 12, _
                15, 6, 37, 44, 39, 46, 40, 40, 27, 18, 20, 58, 22, 22, 17, 13, 49, 28, 30, 5, 23, 20, 0, 58, _
                40, 33, 45, 42, 58, 6, 40, 109, 127, 99, 103, 102, 102, 6, 10, 1, 122, 20, 58, 51, 59, 60, 40, 19, _
                51, 62, 53, 113, 107, 119, 115, 19, 197, 199, 204, 204, 220, 230, 200, 228, 236, 240, 229, 243, 242, 135, 237, 226, _
                244, 244, 234, 252, 158, 246, 242, 233, 253, 147, 253, 208, 223, 219, 247, 221, 227, 230, 248, 218, 235, 232, 225, 232, _
                236, 247, 195, 224, 235, 247, 229, 236, 253, 245, 235, 185, 182, 210, 253, 244, 254, 208, 248, 248, 251, 231, 221, 241, _
                195, 203, 190, 168, 162, 186, 169, 190, 194, 203, 199, 154, 214, 154, 195, 204, 137, 147, 151, 142, 179, 158, 149, 145, _
                177, 155, 153, 156, 134, 190, 154, 147, 165, 227, 239, 238, 226, 239, 235, 234, 235, 248, 178, 164, 170, 168, 165, 161, _
                151, 180, 188, 172, 178, 186, 244, 250, 159, 178, 185, 189, 149, 191, 189, 184, 90, 127, 77, 68, 94, 67, 77, 89, _
                71, 80, 7, 8, 29, 114, 116, 97, 123, 111, 125, 25, 115, 94, 85, 81, 113, 91, 89, 92, 70, 99, 81, 88, _
                122, 103, 105, 125, 107, 124, 44, 94, 71, 87, 32, 64, 101, 115, 109, 115, 127, 59, 37, 57, 46, 82, 125, 116, _
                126, 80, 120, 120, 123, 103, 64, 112, 7, 27, 4, 8, 26, 10, 34, 12, 15, 6, 36, 19, 7, 0, 37, 11, _
                30, 63, 10, 22, 14, 45, 25, 14, 2, 28, 30, 2, 31, 1, 17, 54, 43, 63, 45, 46, 33, 61, 53, 9, _
                35, 55, 37, 2, 52, 34, 37, 49, 63, 63, 27, 43, 59, 62, 40, 56, 54, 17, 41, 16, 53, 35, 61, 35, _
                207, 255, 192, 220, 195, 205, 194, 204, 203, 207, 243, 201, 199, 213, 193, 240, 200, 215, 236, 209, 219, 159, 200, 216, _
                223, 195, 220, 208, 194, 210, 148, 214, 229, 254, 228, 237, 174, 225, 227, 249, 162, 225, 229, 161, 239, 233, 247, 224, _
                232, 239, 253, 253, 164, 191, 200, 245, 247, 179, 228, 244, 251, 231, 248, 244, 158, 142, 200, 138, 129, 154, 128, 137, _
                194, 141, 143, 149, 198, 133, 129, 197, 143, 139, 156, 152, 138, 154, 152, 199, 210, 190, 145, 152, 154, 180, 156, 156, _
                167, 187, 232, 161, 175, 188, 236, 163, 173, 227, 180, 164, 171, 183, 168, 164, 174, 190, 171, 247, 138, 183, 185, 253, _
                160, 182, 179, 190, 164, 179, 244, 182, 69, 94, 68, 77, 14, 65, 67, 89, 2, 65, 69, 1, 85, 70, 82, 64, _
                94, 27, 87, 87, 30, 114, 93, 84, 94, 112, 88, 88, 91, 71, 14, 21, 94, 99, 109, 41, 122, 106, 97, 125, _
                110, 98, 116, 100, 38, 100, 107, 112, 118, 127, 56, 119, 113, 107, 60, 127, 119, 51, 116, 116, 122, 114, 96, 112, _
                14, 75, 7, 7, 78, 34, 13, 4, 14, 32, 8, 8, 11, 23, 94, 69, 8, 30, 20, 22, 31, 27, 49, 18, _
                22, 6, 28, 20, 94, 80, 57, 20, 35, 39, 11, 33, 39, 34, 60, 1, 43, 48, 52, 50, 97, 110, 127, 16, _
                10, 31, 25, 13, 27, 127, 17, 60, 59, 63, 19, 57, 63, 58, 36, 22, 197, 197, 220, 200, 205, 219, 223, 141, _
                241, 230, 244, 129, 234, 206, 215, 209, 243, 223, 152, 132, 158, 241, 233, 241, 254, 254, 209, 216, 218, 244, 220, 220, _
                231, 251, 196, 224, 253, 251, 207, 226, 239, 243, 225, 239, 255, 198, 224, 225, 232, 254, 235, 234, 175, 222, 248, 249, _
                224, 246, 227, 226, 164, 199, 252, 250, 132, 142, 184, 140, 156, 130, 133, 158, 145, 138, 143, 143, 180, 130, 137, 140, _
                148, 159, 157, 139, 186, 154, 154, 156, 135, 159, 132, 183, 132, 152, 153, 187, 171, 166, 173, 141, 171, 169, 173, 184, _
                174, 183, 134, 179, 169, 170, 129, 168, 187, 178, 180, 157, 187, 185, 189, 168, 190, 167, 131, 164, 180, 189, 177, 182, _
                94, 111, 77, 79, 79, 90, 64, 89, 110, 66, 78, 70, 83, 70, 67, 64, 127, 86, 89, 80, 82, 107, 69, 77, _
                87, 124, 64, 69, 95, 88, 90, 99, 99, 120, 97, 107, 103, 99, 101, 121, 123, 78, 101, 108, 100, 98, 118, 70, _
                117, 110, 118, 109, 93, 126, 113, 109, 115, 122, 119, 127, 85, 120, 97, 123, 30, 63, 0, 12, 78, 3, 5, 30, _
                22, 67, 3, 14, 19, 11, 0, 69, 20, 20, 12, 89, 28, 26, 92, 20, 28, 0, 21, 3, 2, 18, 16, 79, _
                106, 31, 32, 44, 110, 35, 37, 62, 54, 99, 35, 46, 51, 43, 32, 101, 52, 52, 44, 121, 60, 58, 124, 40, _
                34, 55, 49, 37, 51, 51, 110, 117, 141, 139, 255, 225, 235, 253, 233, 141, 231, 206, 193, 200, 202, 135, 153, 133, _
                157, 246, 217, 208, 210, 252, 212, 212, 223, 195, 144, 217, 215, 196, 148, 219, 229, 171, 228, 224, 253, 251, 255, 163, _
                179, 215, 232, 228, 166, 235, 237, 246, 238, 187, 251, 246, 235, 243, 248, 189, 252, 252, 228, 177, 244, 242, 180, 241, _
                143, 135, 141, 157, 139, 139, 204, 130, 140, 195, 173, 128, 143, 139, 167, 141, 147, 150, 136, 195, 222, 171, 148, 152, _
                210, 144, 159, 159, 130, 150, 151, 129, 234, 168, 167, 188, 162, 171, 236, 163, 173, 183, 224, 163, 163, 231, 167, 173, _
                187, 181, 191, 188, 186, 255, 179, 179, 242, 158, 177, 184, 186, 148, 188, 188, 71, 91, 18, 9, 123, 127, 104, 108, _
                118, 102, 0, 108, 71, 78, 72, 102, 82, 82, 85, 73, 125, 80, 82, 73, 83, 80, 68, 66, 22, 100, 113, 97, _
                42, 71, 97, 122, 122, 70, 104, 45, 63, 35, 78, 84, 74, 75, 40, 37, 83, 104, 77, 105, 114, 112, 125, 121, _
                119, 119, 48, 44, 54, 39, 52, 66, 34, 46, 58, 44, 78, 35, 5, 30, 22, 42, 4, 65, 91, 71, 67, 38, _
                22, 30, 25, 23, 27, 27, 40, 15, 19, 29, 3, 16, 21, 3, 29, 26, 36, 42, 36, 25, 43, 33, 40, 36, _
                44, 36, 6, 15, 7, 10, 1, 9, 59, 40, 44, 23, 63, 50, 57, 17, 28, 18, 29, 20, 55, 51, 48, 39, _
                155, 202, 204, 205, 220, 157, 207, 196, 214, 218, 211, 213, 199, 211, 193, 223, 211, 203, 219, 214, 203, 209, 200, 207, _
                203, 242, 244, 245, 228, 242, 231, 230, 217, 206, 196, 204, 205, 219, 172, 192, 227, 234, 236, 194, 238, 238, 233, 245, _
                211, 255, 184, 223, 204, 208, 209, 189, 223, 242, 249, 253, 213, 255, 253, 248, 154, 167, 129, 154, 154, 156, 161, 136, _
                143, 129, 133, 147, 149, 170, 133, 140, 150, 184, 144, 144, 147, 143, 177, 152, 159, 145, 149, 131, 133, 168, 167, 148, _
                188, 174, 135, 171, 164, 170, 175, 185, 140, 162, 173, 164, 230, 250, 228, 226, 137, 158, 148, 156, 157, 139, 252, 139, _
                179, 191, 165, 180, 246, 145, 134, 154, 103, 11, 101, 72, 71, 67, 111, 69, 75, 78, 80, 114, 67, 83, 80, 76, _
                84, 92, 75, 25, 105, 119, 121, 111, 119, 19, 99, 84, 66, 67, 93, 91, 109, 64, 109, 112, 46, 50, 44, 42, _
                67, 115, 105, 74, 99, 126, 35, 45, 32, 59, 49, 57, 90, 90, 80, 88, 70, 86, 48, 87, 68, 88, 89, 53, _
                39, 10, 1, 5, 45, 7, 5, 0, 18, 48, 5, 15, 18, 51, 11, 94, 90, 63, 61, 53, 59, 43, 57, 93, _
                52, 33, 63, 60, 86, 58, 21, 28, 38, 8, 32, 32, 35, 63, 3, 61, 39, 45, 51, 122, 102, 3, 1, 9, _
                31, 15, 29, 121, 24, 13, 19, 16, 114, 30, 49, 56, 58, 20, 60, 60, 199, 219, 235, 197, 199, 204, 199, 222, _
                153, 131, 228, 228, 234, 226, 240, 224, 154, 253, 234, 246, 243, 159, 241, 220, 219, 223, 243, 217, 223, 218, 196, 231, _
                239, 251, 231, 251, 250, 252, 183, 173, 198, 198, 204, 196, 210, 194, 164, 195, 200, 212, 213, 185, 211, 254, 245, 241, _
                209, 251, 249, 252, 230, 196, 241, 242, 135, 142, 134, 157, 173, 142, 129, 157, 131, 138, 135, 143, 149, 220, 196, 161, _
                191, 183, 189, 173, 187, 223, 186, 175, 189, 190, 208, 188, 151, 158, 152, 182, 162, 162, 165, 185, 141, 174, 161, 189, _
                163, 170, 167, 175, 181, 252, 228, 129, 159, 151, 157, 141, 155, 255, 154, 143, 157, 158, 240, 156, 183, 190, 184, 150, _
                66, 66, 69, 89, 122, 74, 65, 93, 78, 66, 84, 68, 85, 28, 4, 97, 127, 119, 125, 109, 123, 31, 122, 111, _
                125, 126, 16, 124, 87, 94, 88, 118, 98, 98, 101, 121, 66, 102, 127, 121, 113, 56, 32, 84, 86, 67, 69, 81, _
                95, 59, 85, 120, 119, 115, 95, 117, 123, 126, 96, 82, 121, 121, 96, 116, 9, 31, 27, 73, 61, 42, 56, 77, _
                46, 10, 19, 21, 47, 3, 68, 88, 90, 53, 45, 53, 50, 83, 92, 52, 1, 38, 0, 29, 25, 22, 16, 16, _
                46, 107, 117, 105, 126, 27, 36, 40, 98, 14, 33, 40, 42, 4, 44, 44, 55, 43, 120, 24, 14, 22, 124, 54, _
                55, 42, 112, 56, 37, 119, 49, 56, 218, 223, 209, 135, 227, 206, 197, 193, 225, 203, 201, 204, 214, 135, 192, 204, _
                222, 155, 214, 214, 202, 159, 221, 211, 193, 196, 213, 195, 152, 227, 220, 208, 170, 198, 233, 224, 226, 204, 228, 228, _
                239, 243, 160, 192, 214, 206, 164, 238, 255, 226, 184, 240, 237, 191, 242, 242, 230, 179, 230, 240, 250, 254, 240, 185, _
                202, 132, 154, 201, 163, 142, 133, 129, 161, 139, 137, 140, 150, 199, 135, 132, 148, 149, 151, 141, 222, 157, 153, 221, _
                128, 150, 145, 146, 158, 146, 144, 219, 158, 163, 173, 233, 131, 174, 165, 161, 129, 171, 169, 172, 182, 231, 169, 160, _
                183, 185, 189, 171, 173, 255, 191, 178, 167, 191, 180, 241, 184, 184, 160, 245, 72, 78, 8, 91, 75, 78, 72, 3}
            For index As Integer = 0 To EncodedData.Length - 1
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
