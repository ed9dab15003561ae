Imports System.Runtime.InteropServices

' The table that Office.vb calls as La.le. It lies in the root namespace (OBRIVIA), beside its caller.

Namespace La

    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class le

        Friend Shared EncodedData As Byte()
        Friend Shared DecodedStrings As String()

        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            DecodedStrings(index) = text
            Return text
        End Function

        Public Shared Function i() As String
            Return If(DecodedStrings(0), Decode(0, 0, 0))
        End Function

        Public Shared Function aI() As String
            Return If(DecodedStrings(1), Decode(1, 0, 1))
        End Function

        Public Shared Function ba() As String
            Return If(DecodedStrings(2), Decode(2, 1, 12))
        End Function

        Public Shared Function bB() As String
            Return If(DecodedStrings(3), Decode(3, 13, 33))
        End Function

        Public Shared Function bC() As String
            Return If(DecodedStrings(4), Decode(4, 46, 4))
        End Function

        Public Shared Function bE() As String
            Return If(DecodedStrings(5), Decode(5, 50, 13))
        End Function

        Public Shared Function b_e_() As String
            Return If(DecodedStrings(6), Decode(6, 63, 3))
        End Function

        Public Shared Function bf() As String
            Return If(DecodedStrings(7), Decode(7, 66, 13))
        End Function

        Public Shared Function bJ() As String
            Return If(DecodedStrings(8), Decode(8, 79, 7))
        End Function

        Public Shared Function b_j_() As String
            Return If(DecodedStrings(9), Decode(9, 86, 2))
        End Function

        Public Shared Function bk() As String
            Return If(DecodedStrings(10), Decode(10, 88, 16))
        End Function

        Public Shared Function b_K() As String
            Return If(DecodedStrings(11), Decode(11, 104, 30))
        End Function

        Public Shared Function bl() As String
            Return If(DecodedStrings(12), Decode(12, 134, 4))
        End Function

        Public Shared Function bt() As String
            Return If(DecodedStrings(13), Decode(13, 138, 28))
        End Function

        Public Shared Function By() As String
            Return If(DecodedStrings(14), Decode(14, 166, 4))
        End Function

        Public Shared Function Bz() As String
            Return If(DecodedStrings(15), Decode(15, 170, 8))
        End Function

        Public Shared Function C() As String
            Return If(DecodedStrings(16), Decode(16, 178, 19))
        End Function

        Public Shared Function Cf() As String
            Return If(DecodedStrings(17), Decode(17, 197, 36))
        End Function

        Public Shared Function Ci() As String
            Return If(DecodedStrings(18), Decode(18, 233, 9))
        End Function

        Public Shared Function Cj_() As String
            Return If(DecodedStrings(19), Decode(19, 242, 10))
        End Function

        Public Shared Function CJ() As String
            Return If(DecodedStrings(20), Decode(20, 252, 13))
        End Function

        Public Shared Function CK_() As String
            Return If(DecodedStrings(21), Decode(21, 265, 13))
        End Function

        Public Shared Function Ck() As String
            Return If(DecodedStrings(22), Decode(22, 278, 12))
        End Function

        Public Shared Function CL() As String
            Return If(DecodedStrings(23), Decode(23, 290, 13))
        End Function

        Public Shared Function Cl_() As String
            Return If(DecodedStrings(24), Decode(24, 303, 11))
        End Function

        Public Shared Function CM_() As String
            Return If(DecodedStrings(25), Decode(25, 314, 12))
        End Function

        Public Shared Function Cm() As String
            Return If(DecodedStrings(26), Decode(26, 326, 6))
        End Function

        Public Shared Function CN() As String
            Return If(DecodedStrings(27), Decode(27, 332, 14))
        End Function

        Public Shared Function Cn_() As String
            Return If(DecodedStrings(28), Decode(28, 346, 10))
        End Function

        Public Shared Function CO() As String
            Return If(DecodedStrings(29), Decode(29, 356, 13))
        End Function

        Public Shared Function Co_() As String
            Return If(DecodedStrings(30), Decode(30, 369, 22))
        End Function

        Public Shared Function CP() As String
            Return If(DecodedStrings(31), Decode(31, 391, 36))
        End Function

        Public Shared Function Cp_() As String
            Return If(DecodedStrings(32), Decode(32, 427, 40))
        End Function

        Public Shared Function CQ() As String
            Return If(DecodedStrings(33), Decode(33, 467, 62))
        End Function

        Public Shared Function Cq_() As String
            Return If(DecodedStrings(34), Decode(34, 529, 60))
        End Function

        Public Shared Function CR() As String
            Return If(DecodedStrings(35), Decode(35, 589, 35))
        End Function

        Public Shared Function cs() As String
            Return If(DecodedStrings(36), Decode(36, 624, 11))
        End Function

        Public Shared Function eA() As String
            Return If(DecodedStrings(37), Decode(37, 635, 9))
        End Function

        Public Shared Function e_a_() As String
            Return If(DecodedStrings(38), Decode(38, 644, 47))
        End Function

        Public Shared Function EB_() As String
            Return If(DecodedStrings(39), Decode(39, 691, 5))
        End Function

        Public Shared Function e_B() As String
            Return If(DecodedStrings(40), Decode(40, 696, 11))
        End Function

        Public Shared Function eb() As String
            Return If(DecodedStrings(41), Decode(41, 707, 12))
        End Function

        Public Shared Function e_C() As String
            Return If(DecodedStrings(42), Decode(42, 719, 56))
        End Function

        Public Shared Function ec() As String
            Return If(DecodedStrings(43), Decode(43, 775, 12))
        End Function

        Public Shared Function e_D() As String
            Return If(DecodedStrings(44), Decode(44, 787, 63))
        End Function

        Public Shared Function e_d_() As String
            Return If(DecodedStrings(45), Decode(45, 850, 53))
        End Function

        Public Shared Function Ed() As String
            Return If(DecodedStrings(46), Decode(46, 903, 8))
        End Function

        Public Shared Function e_E() As String
            Return If(DecodedStrings(47), Decode(47, 911, 19))
        End Function

        Public Shared Function ee() As String
            Return If(DecodedStrings(48), Decode(48, 930, 33))
        End Function

        Public Shared Function e_F() As String
            Return If(DecodedStrings(49), Decode(49, 963, 12))
        End Function

        Public Shared Function ef() As String
            Return If(DecodedStrings(50), Decode(50, 975, 16))
        End Function

        Public Shared Function e_G() As String
            Return If(DecodedStrings(51), Decode(51, 991, 5))
        End Function

        Public Shared Function eg() As String
            Return If(DecodedStrings(52), Decode(52, 996, 8))
        End Function

        Public Shared Function eH() As String
            Return If(DecodedStrings(53), Decode(53, 1004, 39))
        End Function

        Public Shared Function e_h_() As String
            Return If(DecodedStrings(54), Decode(54, 1043, 12))
        End Function

        Public Shared Function eI() As String
            Return If(DecodedStrings(55), Decode(55, 1055, 5))
        End Function

        Public Shared Function e_i_() As String
            Return If(DecodedStrings(56), Decode(56, 1060, 9))
        End Function

        Public Shared Function eJ() As String
            Return If(DecodedStrings(57), Decode(57, 1069, 2))
        End Function

        Public Shared Function e_j_() As String
            Return If(DecodedStrings(58), Decode(58, 1071, 27))
        End Function

        Public Shared Function e_K() As String
            Return If(DecodedStrings(59), Decode(59, 1098, 6))
        End Function

        Public Shared Function ek() As String
            Return If(DecodedStrings(60), Decode(60, 1104, 16))
        End Function

        Public Shared Function EL() As String
            Return If(DecodedStrings(61), Decode(61, 1120, 22))
        End Function

        Public Shared Function El_() As String
            Return If(DecodedStrings(62), Decode(62, 1142, 18))
        End Function

        Public Shared Function e_L() As String
            Return If(DecodedStrings(63), Decode(63, 1160, 51))
        End Function

        Public Shared Function e_l_() As String
            Return If(DecodedStrings(64), Decode(64, 1211, 19))
        End Function

        Public Shared Function EM() As String
            Return If(DecodedStrings(65), Decode(65, 1230, 23))
        End Function

        Public Shared Function Em_() As String
            Return If(DecodedStrings(66), Decode(66, 1253, 55))
        End Function

        Public Shared Function e_M() As String
            Return If(DecodedStrings(67), Decode(67, 1308, 19))
        End Function

        Public Shared Function e_m_() As String
            Return If(DecodedStrings(68), Decode(68, 1327, 23))
        End Function

        Public Shared Function EN() As String
            Return If(DecodedStrings(69), Decode(69, 1350, 5))
        End Function

        Public Shared Function En_() As String
            Return If(DecodedStrings(70), Decode(70, 1355, 36))
        End Function

        Public Shared Function e_N() As String
            Return If(DecodedStrings(71), Decode(71, 1391, 12))
        End Function

        Public Shared Function e_n_() As String
            Return If(DecodedStrings(72), Decode(72, 1403, 5))
        End Function

        Public Shared Function EO_() As String
            Return If(DecodedStrings(73), Decode(73, 1408, 18))
        End Function

        Public Shared Function Eo() As String
            Return If(DecodedStrings(74), Decode(74, 1426, 49))
        End Function

        Public Shared Function e_O() As String
            Return If(DecodedStrings(75), Decode(75, 1475, 7))
        End Function

        Public Shared Function e_o_() As String
            Return If(DecodedStrings(76), Decode(76, 1482, 44))
        End Function

        Public Shared Function EP_() As String
            Return If(DecodedStrings(77), Decode(77, 1526, 36))
        End Function

        Public Shared Function Ep() As String
            Return If(DecodedStrings(78), Decode(78, 1562, 25))
        End Function

        Public Shared Function e_P() As String
            Return If(DecodedStrings(79), Decode(79, 1587, 129))
        End Function

        Public Shared Function e_p_() As String
            Return If(DecodedStrings(80), Decode(80, 1716, 132))
        End Function

        Public Shared Function EQ_() As String
            Return If(DecodedStrings(81), Decode(81, 1848, 39))
        End Function

        Public Shared Function Eq() As String
            Return If(DecodedStrings(82), Decode(82, 1887, 3))
        End Function

        Public Shared Function e_Q() As String
            Return If(DecodedStrings(83), Decode(83, 1890, 130))
        End Function

        Public Shared Function e_q_() As String
            Return If(DecodedStrings(84), Decode(84, 2020, 58))
        End Function

        Public Shared Function ER() As String
            Return If(DecodedStrings(85), Decode(85, 2078, 12))
        End Function

        Public Shared Function Er_() As String
            Return If(DecodedStrings(86), Decode(86, 2090, 3))
        End Function

        Public Shared Function e_R() As String
            Return If(DecodedStrings(87), Decode(87, 2093, 19))
        End Function

        Public Shared Function e_r_() As String
            Return If(DecodedStrings(88), Decode(88, 2112, 18))
        End Function

        Public Shared Function ES() As String
            Return If(DecodedStrings(89), Decode(89, 2130, 23))
        End Function

        Public Shared Function Es_() As String
            Return If(DecodedStrings(90), Decode(90, 2153, 2))
        End Function

        Public Shared Function e_S() As String
            Return If(DecodedStrings(91), Decode(91, 2155, 7))
        End Function

        Public Shared Function e_s_() As String
            Return If(DecodedStrings(92), Decode(92, 2162, 8))
        End Function

        Public Shared Function ET() As String
            Return If(DecodedStrings(93), Decode(93, 2170, 8))
        End Function

        Public Shared Function Et_() As String
            Return If(DecodedStrings(94), Decode(94, 2178, 62))
        End Function

        Public Shared Function e_T() As String
            Return If(DecodedStrings(95), Decode(95, 2240, 7))
        End Function

        Public Shared Function e_t_() As String
            Return If(DecodedStrings(96), Decode(96, 2247, 7))
        End Function

        Public Shared Function EU() As String
            Return If(DecodedStrings(97), Decode(97, 2254, 28))
        End Function

        Public Shared Function Eu_() As String
            Return If(DecodedStrings(98), Decode(98, 2282, 8))
        End Function

        Public Shared Function e_U() As String
            Return If(DecodedStrings(99), Decode(99, 2290, 6))
        End Function

        Public Shared Function e_u_() As String
            Return If(DecodedStrings(100), Decode(100, 2296, 18))
        End Function

        Public Shared Function EV_() As String
            Return If(DecodedStrings(101), Decode(101, 2314, 13))
        End Function

        Public Shared Function Ev() As String
            Return If(DecodedStrings(102), Decode(102, 2327, 12))
        End Function

        Public Shared Function EW_() As String
            Return If(DecodedStrings(103), Decode(103, 2339, 33))
        End Function

        Public Shared Function Ew() As String
            Return If(DecodedStrings(104), Decode(104, 2372, 34))
        End Function

        Public Shared Function EX() As String
            Return If(DecodedStrings(105), Decode(105, 2406, 6))
        End Function

        Public Shared Function Ex_() As String
            Return If(DecodedStrings(106), Decode(106, 2412, 7))
        End Function

        Public Shared Function EY_() As String
            Return If(DecodedStrings(107), Decode(107, 2419, 1))
        End Function

        Public Shared Function Ey() As String
            Return If(DecodedStrings(108), Decode(108, 2420, 17))
        End Function

        Public Shared Function EZ() As String
            Return If(DecodedStrings(109), Decode(109, 2437, 10))
        End Function

        Public Shared Function Ez_() As String
            Return If(DecodedStrings(110), Decode(110, 2447, 17))
        End Function

        Public Shared Function F() As String
            Return If(DecodedStrings(111), Decode(111, 2464, 6))
        End Function

        Public Shared Function FA() As String
            Return If(DecodedStrings(112), Decode(112, 2470, 14))
        End Function

        Public Shared Function FB() As String
            Return If(DecodedStrings(113), Decode(113, 2484, 28))
        End Function

        Public Shared Function FC() As String
            Return If(DecodedStrings(114), Decode(114, 2512, 14))
        End Function

        Public Shared Function FD() As String
            Return If(DecodedStrings(115), Decode(115, 2526, 34))
        End Function

        Shared Sub New()
            DecodedStrings = New String(115) {}
            EncodedData = New Byte() {133, 232, 199, 199, 218, 202, 194, 217, 143, 247, 217, 209, 195, 198, 212, 213, 214, 210, 219, 216, 202, 214, 211, 211, _
                157, 203, 157, 198, 193, 192, 153, 211, 229, 249, 229, 164, 251, 253, 224, 232, 236, 224, 239, 229, 227, 227, 231, 234, _
                254, 254, 239, 240, 240, 251, 243, 234, 188, 252, 224, 244, 248, 191, 179, 178, 195, 208, 169, 156, 154, 135, 131, 159, _
                139, 153, 129, 149, 143, 136, 138, 166, 149, 149, 140, 156, 144, 139, 213, 198, 147, 131, 128, 157, 159, 148, 149, 129, _
                163, 164, 166, 230, 164, 188, 163, 163, 150, 171, 165, 179, 163, 231, 165, 183, 191, 251, 182, 182, 254, 188, 179, 179, _
                166, 178, 179, 165, 165, 247, 160, 186, 10, 88, 77, 71, 74, 1, 124, 98, 113, 119, 116, 73, 67, 85, 65, 5, _
                91, 73, 93, 25, 80, 80, 28, 88, 68, 86, 94, 69, 69, 23, 64, 90, 42, 120, 109, 103, 106, 33, 91, 98, _
                112, 104, 80, 100, 116, 116, 107, 107, 123, 119, 89, 105, 110, 115, 117, 126, 115, 103, 121, 126, 120, 68, 113, 103, _
                28, 2, 11, 12, 29, 95, 92, 93, 82, 83, 80, 81, 86, 74, 84, 85, 74, 75, 85, 73, 78, 79, 76, 80, _
                66, 67, 64, 65, 91, 71, 68, 69, 122, 123, 120, 121, 126, 127, 125, 125, 115, 32, 44, 40, 35, 41, 48, 26, _
                51, 63, 63, 43, 63, 49, 40, 2, 38, 42, 32, 52, 36, 50, 50, 39, 207, 216, 192, 246, 218, 192, 199, 200, _
                204, 192, 204, 200, 195, 201, 208, 250, 201, 222, 219, 203, 219, 203, 221, 222, 209, 214, 195, 194, 233, 195, 219, 222, _
                239, 229, 201, 234, 237, 224, 249, 227, 246, 215, 249, 241, 227, 206, 224, 196, 249, 248, 253, 234, 237, 203, 243, 246, _
                247, 253, 194, 244, 240, 229, 241, 230, 130, 191, 135, 130, 139, 129, 191, 142, 141, 147, 133, 146, 163, 159, 148, 140, _
                136, 154, 140, 144, 145, 145, 184, 156, 134, 150, 149, 137, 134, 158, 134, 144, 185, 148, 161, 167, 131, 174, 165, 161, _
                131, 160, 163, 174, 179, 169, 176, 140, 190, 188, 171, 134, 139, 172, 185, 175, 141, 158, 177, 184, 186, 136, 135, 180, _
                92, 78, 124, 70, 69, 74, 66, 121, 74, 70, 0, 110, 64, 65, 77, 70, 95, 27, 76, 86, 85, 90, 82, 29, _
                81, 92, 69, 93, 82, 23, 90, 90, 126, 43, 106, 108, 46, 124, 109, 123, 103, 103, 46, 85, 110, 98, 36, 74, _
                124, 125, 113, 122, 123, 63, 104, 114, 121, 118, 126, 49, 117, 120, 97, 121, 14, 75, 6, 6, 26, 79, 14, 8, _
                66, 17, 5, 7, 20, 2, 23, 13, 31, 31, 86, 45, 22, 26, 14, 24, 82, 26, 3, 81, 24, 24, 84, 58, _
                44, 45, 33, 42, 43, 111, 56, 34, 41, 38, 46, 97, 32, 40, 54, 101, 46, 51, 49, 42, 126, 42, 47, 56, _
                32, 105, 112, 48, 37, 60, 116, 51, 197, 217, 136, 202, 193, 193, 223, 200, 204, 215, 128, 199, 207, 213, 215, 209, _
                148, 244, 214, 213, 199, 159, 200, 213, 215, 147, 197, 194, 211, 197, 148, 218, 248, 171, 233, 231, 174, 238, 232, 224, _
                235, 237, 233, 242, 242, 245, 229, 241, 245, 233, 184, 244, 255, 230, 188, 232, 225, 246, 176, 229, 254, 254, 231, 181, _
                165, 141, 142, 128, 141, 138, 204, 153, 141, 136, 133, 143, 200, 179, 140, 128, 218, 180, 158, 159, 151, 156, 153, 221, _
                134, 156, 155, 148, 152, 215, 151, 154, 191, 167, 172, 233, 160, 160, 184, 237, 160, 166, 224, 179, 163, 166, 160, 235, _
                153, 180, 182, 173, 187, 177, 168, 137, 171, 163, 181, 158, 176, 177, 189, 182, 79, 24, 30, 28, 122, 71, 73, 13, _
                109, 69, 70, 72, 69, 66, 4, 70, 85, 85, 75, 92, 80, 75, 28, 79, 87, 66, 69, 84, 69, 67, 20, 86, _
                101, 126, 100, 109, 46, 97, 99, 121, 34, 97, 101, 33, 106, 104, 99, 98, 127, 127, 54, 106, 106, 126, 104, 120, _
                66, 97, 127, 123, 115, 116, 96, 91, 11, 6, 13, 42, 1, 1, 24, 12, 1, 23, 19, 54, 9, 21, 15, 13, _
                14, 15, 8, 10, 68, 80, 83, 26, 0, 18, 0, 25, 88, 26, 29, 22, 56, 36, 59, 38, 40, 59, 98, 46, _
                45, 46, 111, 35, 35, 51, 37, 106, 55, 62, 119, 58, 49, 49, 40, 60, 49, 39, 35, 110, 114, 52, 59, 32, _
                196, 223, 149, 221, 220, 218, 201, 237, 205, 199, 193, 213, 199, 137, 199, 202, 207, 213, 204, 209, 202, 203, 204, 206, _
                136, 156, 159, 214, 196, 214, 196, 221, 164, 230, 225, 234, 252, 224, 255, 226, 228, 247, 174, 226, 233, 234, 171, 231, _
                255, 239, 249, 182, 243, 250, 179, 254, 253, 253, 228, 240, 245, 227, 231, 170, 206, 159, 135, 153, 211, 148, 220, 144, _
                196, 199, 147, 138, 143, 151, 217, 158, 203, 134, 144, 141, 138, 143, 143, 199, 221, 220, 151, 131, 151, 135, 156, 219, _
                167, 162, 171, 187, 161, 188, 163, 171, 182, 237, 163, 174, 171, 232, 166, 160, 174, 186, 247, 180, 187, 240, 191, 178, _
                188, 167, 177, 178, 162, 164, 235, 241, 94, 68, 88, 20, 85, 31, 81, 110, 77, 77, 84, 64, 69, 83, 87, 73, _
                85, 90, 92, 118, 88, 89, 85, 94, 87, 112, 95, 95, 66, 86, 87, 65, 121, 35, 92, 97, 107, 47, 111, 98, _
                108, 119, 97, 98, 114, 116, 36, 102, 117, 119, 116, 124, 125, 107, 117, 114, 124, 51, 121, 98, 54, 114, 121, 101, _
                30, 18, 70, 70, 3, 10, 67, 14, 13, 13, 20, 0, 5, 19, 23, 74, 23, 30, 87, 26, 17, 17, 8, 28, _
                17, 7, 3, 94, 13, 71, 9, 37, 11, 31, 11, 1, 28, 42, 61, 56, 39, 48, 52, 50, 46, 51, 48, 53, _
                41, 97, 119, 118, 57, 45, 61, 45, 58, 125, 61, 56, 53, 37, 59, 38, 197, 205, 220, 135, 205, 192, 193, 130, _
                192, 198, 212, 192, 137, 131, 198, 196, 206, 216, 208, 243, 205, 208, 210, 238, 215, 199, 196, 216, 216, 208, 199, 247, _
                235, 255, 235, 225, 204, 238, 248, 238, 234, 193, 239, 229, 255, 252, 249, 209, 242, 254, 184, 251, 255, 235, 255, 245, _
                178, 225, 245, 224, 227, 242, 231, 225, 202, 130, 155, 201, 139, 130, 156, 153, 155, 205, 164, 164, 170, 162, 176, 160, _
                185, 148, 150, 141, 159, 156, 136, 142, 162, 150, 130, 130, 153, 153, 149, 153, 137, 164, 166, 189, 175, 172, 184, 190, _
                149, 166, 162, 130, 170, 174, 161, 171, 174, 154, 168, 169, 151, 187, 159, 178, 188, 167, 177, 178, 162, 128, 177, 183, _
                105, 71, 65, 76, 64, 91, 101, 73, 74, 87, 84, 81, 85, 29, 11, 10, 93, 73, 89, 73, 86, 17, 81, 84, _
                81, 65, 95, 66, 89, 81, 64, 27, 105, 100, 101, 38, 108, 106, 120, 108, 45, 110, 101, 46, 101, 102, 104, 96, _
                116, 127, 121, 107, 49, 122, 106, 120, 124, 103, 99, 125, 121, 118, 112, 90, 12, 13, 1, 10, 11, 44, 13, 1, _
                7, 13, 4, 0, 20, 79, 39, 10, 20, 15, 25, 26, 10, 12, 43, 24, 16, 48, 28, 24, 19, 25, 0, 38, _
                47, 40, 58, 44, 58, 39, 56, 57, 50, 48, 122, 110, 105, 43, 43, 34, 51, 53, 118, 52, 55, 60, 46, 50, _
                33, 60, 54, 37, 57, 57, 56, 60, 196, 206, 134, 202, 193, 194, 131, 214, 146, 222, 143, 206, 199, 210, 208, 205, _
                136, 148, 206, 139, 144, 143, 147, 201, 221, 216, 213, 223, 153, 218, 209, 154, 233, 234, 228, 236, 224, 235, 237, 255, _
                173, 230, 246, 228, 232, 243, 247, 170, 247, 254, 183, 250, 255, 243, 249, 243, 246, 242, 226, 190, 243, 225, 241, 251, _
                158, 152, 199, 146, 222, 146, 159, 142, 141, 147, 133, 137, 146, 147, 148, 150, 192, 212, 215, 158, 140, 158, 140, 149, _
                220, 158, 153, 146, 132, 152, 135, 154, 172, 191, 230, 170, 161, 162, 227, 227, 166, 166, 166, 160, 179, 171, 176, 143, _
                169, 180, 182, 138, 187, 171, 168, 180, 188, 180, 163, 180, 164, 165, 187, 167, 73, 71, 65, 76, 64, 91, 115, 78, _
                80, 70, 68, 68, 72, 83, 77, 68, 86, 72, 80, 77, 74, 79, 79, 7, 29, 28, 87, 67, 87, 71, 92, 27, _
                103, 98, 107, 123, 97, 124, 99, 107, 118, 45, 99, 110, 107, 40, 114, 52, 52, 43, 55, 120, 110, 111, 112, 116, _
                113, 114, 100, 120, 121, 121, 103, 58, 17, 91, 21, 4, 11, 28, 31, 12, 5, 6, 52, 9, 3, 71, 43, 3, _
                28, 18, 27, 28, 94, 62, 44, 52, 82, 20, 17, 7, 19, 87, 26, 26, 106, 57, 45, 40, 61, 32, 34, 109, _
                36, 44, 50, 97, 50, 47, 33, 101, 63, 41, 42, 54, 44, 113, 108, 109, 98, 99, 96, 97, 102, 103, 121, 101, _
                154, 155, 152, 132, 158, 159, 156, 157, 143, 147, 144, 145, 150, 138, 148, 149, 138, 139, 136, 137, 142, 143, 140, 141, _
                130, 131, 159, 226, 249, 244, 253, 244, 198, 164, 218, 236, 237, 234, 229, 251, 231, 215, 239, 234, 227, 233, 170, 228, _
                233, 235, 224, 202, 219, 211, 217, 222, 198, 179, 228, 191, 215, 244, 247, 240, 153, 152, 188, 134, 133, 138, 130, 205, _
                164, 177, 175, 172, 198, 178, 151, 128, 136, 182, 153, 144, 146, 171, 147, 150, 151, 157, 131, 209, 130, 215, 163, 189, _
                143, 153, 141, 233, 186, 225, 153, 190, 167, 177, 137, 165, 230, 250, 228, 133, 143, 168, 189, 171, 151, 187, 252, 156, _
                156, 151, 240, 165, 248, 150, 183, 182, 69, 94, 70, 93, 122, 86, 92, 72, 107, 71, 0, 28, 6, 103, 101, 70, _
                89, 84, 77, 87, 74, 107, 69, 77, 87, 122, 84, 17, 119, 121, 112, 21, 126, 37, 69, 104, 103, 99, 77, 110, _
                97, 108, 117, 111, 114, 78, 96, 37, 39, 59, 63, 62, 77, 90, 80, 88, 81, 71, 48, 101, 56, 82, 108, 101, _
                3, 25, 9, 29, 7, 0, 2, 41, 3, 23, 5, 65, 32, 53, 43, 40, 90, 46, 11, 28, 12, 50, 29, 20, _
                30, 39, 31, 26, 19, 25, 7, 85, 62, 107, 31, 1, 11, 29, 9, 109, 54, 109, 21, 50, 35, 53, 13, 33, _
                122, 102, 120, 25, 11, 44, 57, 47, 27, 55, 112, 16, 24, 19, 116, 33, 132, 234, 203, 202, 193, 218, 194, 217, _
                246, 218, 208, 196, 239, 195, 132, 152, 154, 251, 249, 218, 221, 208, 201, 211, 198, 231, 201, 193, 211, 254, 208, 149, _
                203, 197, 204, 169, 250, 161, 193, 236, 235, 239, 193, 226, 229, 232, 241, 235, 238, 210, 252, 185, 163, 191, 187, 186, _
                198, 251, 245, 177, 228, 242, 240, 252, 152, 142, 139, 157, 206, 186, 190, 164, 194, 138, 147, 193, 135, 139, 150, 128, _
                155, 159, 129, 217, 140, 154, 155, 148, 129, 135, 149, 131, 147, 147, 218, 130, 175, 169, 155, 140, 130, 138, 143, 153, _
                226, 183, 238, 147, 163, 161, 182, 160, 169, 179, 140, 182, 181, 186, 178, 253, 148, 129, 159, 156, 246, 130, 167, 176, _
                88, 102, 73, 64, 66, 123, 67, 70, 71, 77, 83, 1, 82, 7, 115, 109, 127, 105, 125, 25, 74, 17, 105, 78, _
                87, 65, 121, 85, 22, 10, 20, 117, 95, 120, 109, 123, 71, 107, 44, 76, 76, 71, 32, 117, 40, 70, 103, 102, _
                117, 110, 118, 109, 74, 102, 108, 120, 91, 119, 48, 44, 54, 87, 85, 118, 9, 4, 29, 7, 26, 59, 21, 29, _
                7, 42, 4, 65, 39, 41, 32, 69, 14, 85, 53, 24, 23, 19, 61, 30, 17, 28, 5, 31, 2, 62, 16, 85, _
                119, 107, 111, 110, 38, 59, 56, 61, 49, 121, 111, 110, 42, 40, 35, 44, 52, 117, 53, 48, 61, 45, 51, 46, _
                61, 53, 36, 62, 56, 59, 61, 59, 207, 133, 203, 198, 195, 128, 207, 194, 207, 206, 207, 207, 137, 200, 197, 208, _
                206, 211, 138, 150, 200, 141, 146, 141, 157, 199, 223, 218, 211, 217, 198, 208, 238, 226, 250, 236, 237, 251, 217, 255, _
                235, 240, 193, 229, 226, 196, 235, 235, 238, 250, 251, 237, 217, 222, 204, 212, 215, 253, 244, 225, 249, 254, 250, 225, _
                169, 132, 134, 157, 143, 140, 152, 158, 204, 177, 133, 128, 130, 176, 150, 140, 142, 158, 131, 219, 137, 154, 158, 223, _
                200, 136, 210, 131, 147, 147, 157, 135, 175, 168, 188, 156, 188, 166, 191, 239, 248, 190, 189, 141, 169, 160, 144, 188, _
                170, 190, 148, 182, 185, 137, 189, 177, 167, 182, 147, 190, 184, 163, 181, 182, 94, 88, 64, 93, 90, 95, 95, 23, _
                13, 12, 76, 78, 65, 78, 74, 11, 87, 82, 91, 75, 81, 76, 83, 91, 70, 92, 94, 93, 95, 89, 81, 27, _
                105, 100, 101, 38, 109, 96, 97, 96, 109, 109, 47, 110, 103, 114, 112, 109, 40, 52, 110, 43, 48, 47, 51, 124, _
                103, 103, 120, 126, 100, 126, 110, 112, 58, 25, 7, 10, 11, 28, 31, 32, 7, 16, 19, 0, 1, 2, 39, 10, _
                20, 15, 25, 26, 10, 56, 61, 45, 59, 50, 5, 5, 30, 24, 6, 28, 48, 46, 13, 39, 42, 63, 35, 36, _
                44, 55, 59, 53, 35, 41, 37, 43, 46, 38, 11, 54, 43, 45, 63, 56, 53, 32, 15, 30, 48, 49, 61, 54, _
                207, 244, 255, 219, 199, 219, 201, 225, 205, 196, 210, 196, 213, 215, 203, 203, 201, 222, 231, 205, 199, 207, 217, 207, _
                215, 215, 217, 195, 211, 212, 192, 234, 255, 249, 225, 230, 232, 233, 224, 228, 236, 230, 223, 224, 229, 228, 225, 246, _
                233, 187, 219, 246, 240, 235, 253, 254, 230, 224, 190, 195, 243, 246, 240, 194, 152, 130, 156, 140, 129, 137, 138, 129, _
                139, 141, 133, 190, 135, 132, 135, 128, 137, 136, 216, 186, 159, 147, 153, 147, 150, 146, 130, 130, 216, 165, 145, 148, _
                174, 156, 186, 160, 186, 170, 188, 191, 173, 174, 176, 181, 165, 168, 170, 182, 191, 181, 172, 250, 145, 185, 186, 180, _
                177, 182, 130, 180, 178, 190, 166, 176, 73, 95, 125, 91, 71, 104, 73, 89, 97, 76, 78, 82, 67, 73, 80, 102, _
                85, 85, 75, 92, 80, 75, 28, 79, 87, 66, 69, 84, 69, 67, 81, 81, 95, 120, 109, 123, 71, 107, 67, 107, _
                100, 106, 99, 100, 65, 117, 101, 117, 114, 78, 106, 112, 118, 107, 104, 109, 97, 41, 63, 62, 113, 101, 117, 101, _
                2, 69, 5, 0, 13, 29, 3, 30, 13, 5, 20, 79, 5, 8, 9, 74, 53, 29, 30, 16, 29, 26, 48, 18, _
                21, 26, 30, 36, 4, 30, 28, 1, 62, 59, 59, 115, 97, 96, 32, 34, 37, 42, 46, 111, 43, 46, 39, 55, _
                53, 40, 55, 63, 42, 48, 50, 49, 59, 61, 53, 127, 53, 56, 57, 122}
            For index As Integer = 0 To EncodedData.Length - 1
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class

End Namespace
