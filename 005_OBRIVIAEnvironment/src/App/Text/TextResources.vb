Imports System.Runtime.InteropServices

Namespace Global.App.Text
    ''' <summary>
    ''' The class has only shared fields and methods, so this layout attribute has no instance
    ''' fields to arrange. It governs instance field layout and string marshaling.
    ''' </summary>
    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class TextResources

        ''' <summary>
        ''' Shared Sub New transforms this table in place into plain UTF-8 bytes. Each accessor
        ''' below names a slice of it by byte offset and byte length. Other code in the assembly can
        ''' reach this field, and the offsets hold only for the table as built here. Rewriting or
        ''' replacing it would shift every slice.
        ''' </summary>
        Friend Shared EncodedData As Byte()
        ''' <summary>
        ''' Cache of converted strings, one slot per accessor index. A slot stays Nothing until its
        ''' accessor first runs.
        ''' </summary>
        Friend Shared DecodedStrings As String()

        ''' <summary>
        ''' Converts length bytes starting at offset into text with UTF-8 and stores the result in
        ''' slot index. Later calls for that slot then skip the conversion. Length counts bytes, not
        ''' characters: a character outside ASCII takes two to four bytes, so the returned string
        ''' can be shorter than length. An offset plus length that runs past the table makes
        ''' GetString throw an ArgumentOutOfRangeException.
        ''' </summary>
        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            ' Each accessor's If(...) returns the stored string instead of calling Decode again,
            ' so the cache must be written before returning. If two threads reach an empty slot
            ' together, both convert, and the second write replaces the first with an equal
            ' string.
            DecodedStrings(index) = text
            Return text
        End Function

        ''' <summary>
        ''' The two-argument If evaluates Decode only when the slot is Nothing. The first call
        ''' converts bytes 0 through 4 (5 bytes), and every later call returns the cached string.
        ''' </summary>
        Public Shared Function CachedText11() As String
            Return If(DecodedStrings(11), Decode(11, 0, 5))
        End Function

        ''' <summary>
        ''' Bytes 5 through 12. The range starts at 5 = 0 + 5, right where CachedText11 stops. Every
        ''' accessor keeps this pattern, so changing one length means moving every later offset.
        ''' </summary>
        Public Shared Function CachedText12() As String
            Return If(DecodedStrings(12), Decode(12, 5, 8))
        End Function

        ''' <summary>
        ''' Slot numbers jump from 12 to 15 while the bytes stay contiguous: 13 = 5 + 8. A slot
        ''' number picks only the cache entry, never the position in the table.
        ''' </summary>
        Public Shared Function CachedText15() As String
            Return If(DecodedStrings(15), Decode(15, 13, 5))
        End Function

        ''' <summary>
        ''' Starts at 18 = 13 + 5 and takes 12 bytes, through byte 29.
        ''' </summary>
        Public Shared Function CachedText56() As String
            Return If(DecodedStrings(56), Decode(56, 18, 12))
        End Function

        ''' <summary>
        ''' 30 = 18 + 12; seven bytes, 30 through 36.
        ''' </summary>
        Public Shared Function CachedText59() As String
            Return If(DecodedStrings(59), Decode(59, 30, 7))
        End Function

        Public Shared Function CachedText61() As String
            Return If(DecodedStrings(61), Decode(61, 37, 7))
        End Function

        ''' <summary>
        ''' 44 = 37 + 7 from CachedText61; ten bytes, through 53.
        ''' </summary>
        Public Shared Function CachedText66() As String
            Return If(DecodedStrings(66), Decode(66, 44, 10))
        End Function

        Public Shared Function CachedText67() As String
            Return If(DecodedStrings(67), Decode(67, 54, 11))
        End Function

        ''' <summary>
        ''' 19 bytes from 65 (54 + 11), so the next range begins at 84.
        ''' </summary>
        Public Shared Function CachedText68() As String
            Return If(DecodedStrings(68), Decode(68, 65, 19))
        End Function

        Public Shared Function CachedText69() As String
            Return If(DecodedStrings(69), Decode(69, 84, 7))
        End Function

        ''' <summary>
        ''' A four-byte slice, 91 through 94. Its string has at most four characters, fewer if any
        ''' character needs several UTF-8 bytes.
        ''' </summary>
        Public Shared Function CachedText70() As String
            Return If(DecodedStrings(70), Decode(70, 91, 4))
        End Function

        Public Shared Function CachedText71() As String
            Return If(DecodedStrings(71), Decode(71, 95, 7))
        End Function

        Public Shared Function CachedText72() As String
            Return If(DecodedStrings(72), Decode(72, 102, 10))
        End Function

        ''' <summary>
        ''' 112 = 102 + 10; twelve bytes, ending at 123.
        ''' </summary>
        Public Shared Function CachedText73() As String
            Return If(DecodedStrings(73), Decode(73, 112, 12))
        End Function

        Public Shared Function CachedText74() As String
            Return If(DecodedStrings(74), Decode(74, 124, 11))
        End Function

        Public Shared Function CachedText76() As String
            Return If(DecodedStrings(76), Decode(76, 135, 10))
        End Function

        ''' <summary>
        ''' After the gap in slot numbers (76 to 78), the offset still follows on: 145 = 135 + 10.
        ''' </summary>
        Public Shared Function CachedText78() As String
            Return If(DecodedStrings(78), Decode(78, 145, 17))
        End Function

        Public Shared Function CachedText79() As String
            Return If(DecodedStrings(79), Decode(79, 162, 14))
        End Function

        Public Shared Function CachedText81() As String
            Return If(DecodedStrings(81), Decode(81, 176, 6))
        End Function

        ''' <summary>
        ''' 182 = 176 + 6; six bytes like its neighbours on either side.
        ''' </summary>
        Public Shared Function CachedText83() As String
            Return If(DecodedStrings(83), Decode(83, 182, 6))
        End Function

        Public Shared Function CachedText93() As String
            Return If(DecodedStrings(93), Decode(93, 188, 6))
        End Function

        Public Shared Function CachedText96() As String
            Return If(DecodedStrings(96), Decode(96, 194, 10))
        End Function

        ''' <summary>
        ''' Slot numbers skip from 96 to 106; bytes continue at 204 = 194 + 10.
        ''' </summary>
        Public Shared Function CachedText106() As String
            Return If(DecodedStrings(106), Decode(106, 204, 11))
        End Function

        Public Shared Function CachedText107() As String
            Return If(DecodedStrings(107), Decode(107, 215, 11))
        End Function

        Public Shared Function CachedText111() As String
            Return If(DecodedStrings(111), Decode(111, 226, 10))
        End Function

        Public Shared Function CachedText112() As String
            Return If(DecodedStrings(112), Decode(112, 236, 12))
        End Function

        ''' <summary>
        ''' 248 = 236 + 12; eight bytes, ending at 255, the last index the XOR mask below could
        ''' leave unmasked.
        ''' </summary>
        Public Shared Function CachedText117() As String
            Return If(DecodedStrings(117), Decode(117, 248, 8))
        End Function

        ''' <summary>
        ''' First slice wholly past index 255, bytes 256 through 268. These are the positions whose
        ''' transformation relies on the And &amp;HFF in the constructor.
        ''' </summary>
        Public Shared Function CachedText118() As String
            Return If(DecodedStrings(118), Decode(118, 256, 13))
        End Function

        Public Shared Function CachedText119() As String
            Return If(DecodedStrings(119), Decode(119, 269, 11))
        End Function

        Public Shared Function CachedText120() As String
            Return If(DecodedStrings(120), Decode(120, 280, 13))
        End Function

        Public Shared Function CachedText121() As String
            Return If(DecodedStrings(121), Decode(121, 293, 8))
        End Function

        ''' <summary>
        ''' A 38-byte slice, 301 through 338, so CachedText123 starts at 339.
        ''' </summary>
        Public Shared Function CachedText122() As String
            Return If(DecodedStrings(122), Decode(122, 301, 38))
        End Function

        Public Shared Function CachedText123() As String
            Return If(DecodedStrings(123), Decode(123, 339, 19))
        End Function

        Public Shared Function CachedText130() As String
            Return If(DecodedStrings(130), Decode(130, 358, 11))
        End Function

        Public Shared Function CachedText136() As String
            Return If(DecodedStrings(136), Decode(136, 369, 10))
        End Function

        ''' <summary>
        ''' 31 bytes from 379, so the next range begins at 410.
        ''' </summary>
        Public Shared Function CachedText138() As String
            Return If(DecodedStrings(138), Decode(138, 379, 31))
        End Function

        ''' <summary>
        ''' The longest slice, 59 bytes from 410 through 468. The cached string holds at most 59
        ''' characters.
        ''' </summary>
        Public Shared Function CachedText141() As String
            Return If(DecodedStrings(141), Decode(141, 410, 59))
        End Function

        Public Shared Function CachedText142() As String
            Return If(DecodedStrings(142), Decode(142, 469, 8))
        End Function

        Public Shared Function CachedText143() As String
            Return If(DecodedStrings(143), Decode(143, 477, 9))
        End Function

        ''' <summary>
        ''' 26 bytes from 486, ending at 511; the next accessor starts at 512.
        ''' </summary>
        Public Shared Function CachedText144() As String
            Return If(DecodedStrings(144), Decode(144, 486, 26))
        End Function

        Public Shared Function CachedText145() As String
            Return If(DecodedStrings(145), Decode(145, 512, 5))
        End Function

        Public Shared Function CachedText146() As String
            Return If(DecodedStrings(146), Decode(146, 517, 13))
        End Function

        Public Shared Function CachedText147() As String
            Return If(DecodedStrings(147), Decode(147, 530, 10))
        End Function

        ''' <summary>
        ''' 540 = 530 + 10; five bytes, 540 through 544.
        ''' </summary>
        Public Shared Function CachedText148() As String
            Return If(DecodedStrings(148), Decode(148, 540, 5))
        End Function

        Public Shared Function CachedText149() As String
            Return If(DecodedStrings(149), Decode(149, 545, 12))
        End Function

        Public Shared Function CachedText150() As String
            Return If(DecodedStrings(150), Decode(150, 557, 8))
        End Function

        Public Shared Function CachedText151() As String
            Return If(DecodedStrings(151), Decode(151, 565, 10))
        End Function

        ''' <summary>
        ''' 575 = 565 + 10; twelve bytes, so CachedText153 starts at 587.
        ''' </summary>
        Public Shared Function CachedText152() As String
            Return If(DecodedStrings(152), Decode(152, 575, 12))
        End Function

        Public Shared Function CachedText153() As String
            Return If(DecodedStrings(153), Decode(153, 587, 6))
        End Function

        Public Shared Function CachedText154() As String
            Return If(DecodedStrings(154), Decode(154, 593, 5))
        End Function

        Public Shared Function CachedText155() As String
            Return If(DecodedStrings(155), Decode(155, 598, 7))
        End Function

        ''' <summary>
        ''' 15 bytes from 605, ending at 619.
        ''' </summary>
        Public Shared Function CachedText156() As String
            Return If(DecodedStrings(156), Decode(156, 605, 15))
        End Function

        Public Shared Function CachedText157() As String
            Return If(DecodedStrings(157), Decode(157, 620, 12))
        End Function

        Public Shared Function CachedText158() As String
            Return If(DecodedStrings(158), Decode(158, 632, 14))
        End Function

        ''' <summary>
        ''' 16 bytes from 646 = 632 + 14; the next range begins at 662.
        ''' </summary>
        Public Shared Function CachedText159() As String
            Return If(DecodedStrings(159), Decode(159, 646, 16))
        End Function

        Public Shared Function CachedText160() As String
            Return If(DecodedStrings(160), Decode(160, 662, 10))
        End Function

        Public Shared Function CachedText161() As String
            Return If(DecodedStrings(161), Decode(161, 672, 12))
        End Function

        Public Shared Function CachedText162() As String
            Return If(DecodedStrings(162), Decode(162, 684, 10))
        End Function

        ''' <summary>
        ''' 694 = 684 + 10; nine bytes, and CachedText164 also takes nine.
        ''' </summary>
        Public Shared Function CachedText163() As String
            Return If(DecodedStrings(163), Decode(163, 694, 9))
        End Function

        Public Shared Function CachedText164() As String
            Return If(DecodedStrings(164), Decode(164, 703, 9))
        End Function

        Public Shared Function CachedText165() As String
            Return If(DecodedStrings(165), Decode(165, 712, 7))
        End Function

        Public Shared Function CachedText166() As String
            Return If(DecodedStrings(166), Decode(166, 719, 8))
        End Function

        ''' <summary>
        ''' 727 = 719 + 8; eleven bytes, the same length as CachedText168.
        ''' </summary>
        Public Shared Function CachedText167() As String
            Return If(DecodedStrings(167), Decode(167, 727, 11))
        End Function

        Public Shared Function CachedText168() As String
            Return If(DecodedStrings(168), Decode(168, 738, 11))
        End Function

        Public Shared Function CachedText169() As String
            Return If(DecodedStrings(169), Decode(169, 749, 10))
        End Function

        Public Shared Function CachedText170() As String
            Return If(DecodedStrings(170), Decode(170, 759, 10))
        End Function

        ''' <summary>
        ''' 769 = 759 + 10; six bytes, through 774.
        ''' </summary>
        Public Shared Function CachedText171() As String
            Return If(DecodedStrings(171), Decode(171, 769, 6))
        End Function

        Public Shared Function CachedText172() As String
            Return If(DecodedStrings(172), Decode(172, 775, 12))
        End Function

        Public Shared Function CachedText173() As String
            Return If(DecodedStrings(173), Decode(173, 787, 13))
        End Function

        Public Shared Function CachedText174() As String
            Return If(DecodedStrings(174), Decode(174, 800, 10))
        End Function

        ''' <summary>
        ''' 810 = 800 + 10; nine bytes, so the next range starts at 819.
        ''' </summary>
        Public Shared Function CachedText175() As String
            Return If(DecodedStrings(175), Decode(175, 810, 9))
        End Function

        Public Shared Function CachedText176() As String
            Return If(DecodedStrings(176), Decode(176, 819, 11))
        End Function

        Public Shared Function CachedText177() As String
            Return If(DecodedStrings(177), Decode(177, 830, 14))
        End Function

        Public Shared Function CachedText178() As String
            Return If(DecodedStrings(178), Decode(178, 844, 13))
        End Function

        ''' <summary>
        ''' 857 = 844 + 13; twelve bytes, ending at 868.
        ''' </summary>
        Public Shared Function CachedText179() As String
            Return If(DecodedStrings(179), Decode(179, 857, 12))
        End Function

        Public Shared Function CachedText180() As String
            Return If(DecodedStrings(180), Decode(180, 869, 10))
        End Function

        Public Shared Function CachedText181() As String
            Return If(DecodedStrings(181), Decode(181, 879, 12))
        End Function

        Public Shared Function CachedText182() As String
            Return If(DecodedStrings(182), Decode(182, 891, 8))
        End Function

        Public Shared Function CachedText183() As String
            Return If(DecodedStrings(183), Decode(183, 899, 6))
        End Function

        ''' <summary>
        ''' 25 bytes from 905 (899 + 6), so CachedText185 starts at 930.
        ''' </summary>
        Public Shared Function CachedText184() As String
            Return If(DecodedStrings(184), Decode(184, 905, 25))
        End Function

        Public Shared Function CachedText185() As String
            Return If(DecodedStrings(185), Decode(185, 930, 19))
        End Function

        ''' <summary>
        ''' 38 bytes from 949 = 930 + 19, the same length as CachedText122.
        ''' </summary>
        Public Shared Function CachedText186() As String
            Return If(DecodedStrings(186), Decode(186, 949, 38))
        End Function

        ''' <summary>
        ''' Slot numbers jump from 186 to 214, yet the bytes follow directly: 987 = 949 + 38.
        ''' </summary>
        Public Shared Function CachedText214() As String
            Return If(DecodedStrings(214), Decode(214, 987, 9))
        End Function

        Public Shared Function CachedText215() As String
            Return If(DecodedStrings(215), Decode(215, 996, 19))
        End Function

        Public Shared Function CachedText216() As String
            Return If(DecodedStrings(216), Decode(216, 1015, 5))
        End Function

        Public Shared Function CachedText217() As String
            Return If(DecodedStrings(217), Decode(217, 1020, 6))
        End Function

        ''' <summary>
        ''' The shortest slice, three bytes, 1026 through 1028.
        ''' </summary>
        Public Shared Function CachedText218() As String
            Return If(DecodedStrings(218), Decode(218, 1026, 3))
        End Function

        Public Shared Function CachedText219() As String
            Return If(DecodedStrings(219), Decode(219, 1029, 8))
        End Function

        Public Shared Function CachedText220() As String
            Return If(DecodedStrings(220), Decode(220, 1037, 5))
        End Function

        Public Shared Function CachedText221() As String
            Return If(DecodedStrings(221), Decode(221, 1042, 8))
        End Function

        Public Shared Function CachedText222() As String
            Return If(DecodedStrings(222), Decode(222, 1050, 7))
        End Function

        ''' <summary>
        ''' 1057 = 1050 + 7; nine bytes, so CachedText224 starts at 1066.
        ''' </summary>
        Public Shared Function CachedText223() As String
            Return If(DecodedStrings(223), Decode(223, 1057, 9))
        End Function

        Public Shared Function CachedText224() As String
            Return If(DecodedStrings(224), Decode(224, 1066, 7))
        End Function

        Public Shared Function CachedText225() As String
            Return If(DecodedStrings(225), Decode(225, 1073, 7))
        End Function

        Public Shared Function CachedText226() As String
            Return If(DecodedStrings(226), Decode(226, 1080, 8))
        End Function

        ''' <summary>
        ''' 25 bytes from 1088 = 1080 + 8; the next range begins at 1113.
        ''' </summary>
        Public Shared Function CachedText227() As String
            Return If(DecodedStrings(227), Decode(227, 1088, 25))
        End Function

        Public Shared Function CachedText228() As String
            Return If(DecodedStrings(228), Decode(228, 1113, 20))
        End Function

        ''' <summary>
        ''' 1133 = 1113 + 20; four bytes, 1133 through 1136.
        ''' </summary>
        Public Shared Function CachedText229() As String
            Return If(DecodedStrings(229), Decode(229, 1133, 4))
        End Function

        ''' <summary>
        ''' The last slice ends at 1137 + 37 = 1174, the length of the table. The ranges cover the
        ''' whole table with no gap or overlap.
        ''' </summary>
        Public Shared Function CachedText230() As String
            Return If(DecodedStrings(230), Decode(230, 1137, 37))
        End Function

        ''' <summary>
        ''' Runs once, before the first use of any shared member, so every accessor sees the
        ''' transformed table. It allocates the cache, builds the table and then rewrites it in
        ''' place.
        ''' </summary>
        Shared Sub New()
            ' The number is the upper bound, not the count: this makes 231 slots, 0 through 230,
            ' so the highest accessor index fits.
            DecodedStrings = New String(230) {}
            EncodedData = New Byte() {254, 194, 220, 197, 203, 251, 205, 223, 197, 198, 212, 232, 194, 232, 214, 193, 223, 201, 251, 214, 208, 209, 239, 201, _
                192, 218, 222, 214, 255, 211, 228, 212, 237, 238, 250, 192, 234, 203, 233, 254, 225, 241, 233, 241, 203, 232, 224, 240, _
                246, 254, 214, 248, 243, 250, 209, 242, 246, 230, 252, 244, 229, 200, 211, 240, 158, 166, 135, 141, 155, 131, 137, 158, _
                206, 179, 129, 134, 131, 161, 141, 137, 142, 158, 138, 138, 179, 144, 152, 136, 158, 150, 131, 165, 143, 135, 145, 182, _
                166, 170, 187, 186, 135, 171, 131, 175, 168, 166, 163, 181, 136, 166, 169, 160, 149, 185, 178, 188, 189, 171, 154, 180, _
                190, 167, 181, 163, 149, 182, 186, 150, 69, 71, 68, 72, 94, 92, 73, 110, 67, 77, 114, 68, 64, 85, 65, 86, _
                82, 120, 87, 87, 74, 94, 85, 83, 87, 65, 100, 84, 91, 71, 88, 84, 126, 110, 75, 102, 96, 123, 109, 100, _
                108, 102, 114, 66, 106, 102, 119, 118, 82, 126, 121, 125, 123, 109, 90, 114, 125, 103, 117, 99, 70, 118, 102, 116, _
                7, 24, 37, 8, 0, 26, 13, 1, 43, 13, 9, 21, 46, 2, 5, 1, 31, 9, 59, 21, 31, 12, 15, 48, _
                29, 23, 5, 29, 19, 52, 24, 20, 57, 56, 24, 59, 43, 60, 41, 57, 12, 34, 45, 36, 20, 34, 41, 42, _
                44, 62, 8, 43, 59, 44, 57, 41, 26, 7, 29, 29, 31, 57, 61, 33, 231, 196, 204, 220, 194, 202, 250, 196, _
                199, 212, 197, 211, 213, 247, 197, 194, 223, 253, 209, 213, 202, 218, 206, 206, 224, 214, 220, 208, 194, 222, 219, 219, _
                221, 227, 237, 251, 235, 223, 237, 234, 231, 205, 225, 236, 227, 196, 235, 240, 246, 255, 184, 247, 241, 235, 188, 241, _
                253, 242, 244, 177, 226, 255, 241, 181, 135, 132, 140, 156, 130, 138, 204, 137, 135, 133, 137, 143, 143, 147, 141, 138, _
                148, 136, 214, 173, 145, 144, 144, 159, 147, 129, 131, 174, 177, 146, 128, 183, 191, 191, 188, 166, 160, 188, 156, 191, _
                173, 160, 165, 178, 181, 137, 165, 168, 191, 136, 137, 149, 155, 177, 189, 191, 190, 182, 180, 146, 185, 162, 184, 177, _
                10, 69, 71, 93, 14, 67, 67, 76, 70, 3, 84, 73, 67, 7, 80, 74, 85, 87, 90, 88, 76, 31, 71, 13, _
                79, 29, 115, 94, 67, 91, 80, 21, 100, 100, 124, 41, 124, 122, 98, 45, 118, 107, 101, 33, 99, 105, 101, 103, _
                118, 114, 118, 126, 62, 110, 105, 120, 96, 106, 48, 126, 112, 55, 96, 125, 15, 75, 28, 6, 1, 3, 14, 12, _
                16, 67, 2, 20, 18, 19, 11, 11, 90, 0, 72, 4, 80, 47, 29, 26, 23, 39, 9, 1, 19, 39, 21, 18, _
                47, 56, 23, 14, 43, 59, 28, 44, 37, 38, 51, 109, 11, 40, 32, 48, 54, 62, 43, 117, 19, 48, 56, 40, _
                62, 54, 21, 39, 51, 57, 32, 38, 250, 202, 207, 204, 221, 230, 194, 217, 199, 209, 198, 192, 197, 194, 234, 196, _
                215, 222, 244, 216, 199, 208, 201, 201, 252, 210, 221, 212, 226, 222, 192, 217, 239, 194, 235, 230, 224, 204, 255, 254, _
                193, 239, 225, 242, 245, 206, 231, 234, 244, 213, 249, 244, 251, 202, 238, 241, 192, 246, 231, 227, 255, 227, 241, 198, _
                137, 153, 129, 153, 154, 174, 143, 153, 139, 149, 133, 178, 133, 149, 141, 149, 142, 168, 140, 128, 146, 154, 187, 152, _
                156, 150, 130, 152, 149, 165, 145, 147, 184, 174, 187, 161, 135, 161, 184, 168, 176, 181, 161, 173, 132, 168, 160, 188, _
                153, 168, 171, 154, 178, 190, 175, 174, 158, 178, 169, 190, 163, 163, 128, 176, 71, 91, 68, 72, 90, 74, 96, 76, _
                91, 76, 85, 85, 118, 72, 87, 76, 78, 82, 87, 87, 119, 91, 111, 108, 126, 118, 94, 80, 84, 91, 81, 81, _
                93, 110, 106, 74, 97, 98, 124, 98, 108, 102, 110, 117, 69, 102, 106, 64, 116, 119, 121, 107, 121, 122, 85, 126, _
                125, 125, 83, 125, 119, 100, 103, 92, 9, 4, 6, 32, 3, 14, 11, 8, 54, 2, 2, 47, 7, 10, 1, 49, _
                27, 25, 55, 11, 26, 26, 14, 55, 33, 50, 22, 5, 19, 5, 56, 26, 43, 47, 27, 33, 33, 56, 27, 37, _
                39, 45, 14, 36, 49, 23, 54, 32, 41, 62, 44, 13, 59, 39, 40, 13, 32, 54, 35, 52, 34, 30, 55, 58, _
                196, 234, 203, 221, 199, 217, 201, 224, 205, 199, 213, 205, 195, 226, 210, 192, 212, 207, 203, 244, 209, 219, 201, 209, _
                215, 246, 198, 212, 216, 195, 253, 209, 207, 253, 237, 231, 250, 204, 224, 236, 241, 240, 197, 247, 227, 233, 240, 209, _
                227, 235, 253, 220, 232, 250, 242, 233, 211, 240, 228, 248, 249, 249, 196, 231, 133, 155, 141, 155, 154, 150, 170, 132, _
                142, 151, 133, 147, 182, 149, 139, 134, 159, 136, 139, 191, 151, 147, 136, 152, 128, 190, 159, 149, 131, 155, 145, 179, _
                163, 167, 188, 172, 188, 159, 173, 170, 167, 133, 169, 173, 178, 162, 182, 136, 191, 175, 176, 182, 186, 153, 181, 177, _
                166, 182, 162, 161, 164, 184, 164, 176, 88, 95, 81, 74, 70, 78, 66, 74, 71, 96, 79, 84, 74, 67, 4, 75, _
                85, 79, 24, 85, 81, 94, 88, 29, 70, 91, 85, 17, 70, 86, 83, 80, 121, 37, 88, 104, 105, 106, 127, 82, _
                69, 102, 116, 85, 103, 101, 73, 106, 126, 110, 116, 124, 109, 92, 115, 104, 126, 119, 48, 127, 121, 99, 52, 121, _
                5, 10, 12, 73, 26, 7, 9, 77, 15, 12, 4, 20, 10, 2, 23, 69, 21, 29, 88, 13, 22, 26, 92, 9, _
                19, 17, 94, 34, 29, 30, 26, 6, 21, 12, 45, 61, 29, 36, 37, 35, 49, 111, 3, 50, 53, 107, 18, 36, _
                40, 50, 57, 59, 50, 58, 47, 14, 57, 58, 62, 34, 5, 60, 61, 59, 227, 207, 235, 218, 221, 233, 197, 193, _
                199, 237, 193, 204, 195, 228, 215, 214, 243, 223, 241, 215, 252, 202, 210, 217, 222, 214, 212, 212, 208, 214, 193, 217, _
                254, 221, 233, 251, 231, 238, 238, 225, 231, 240, 214, 224, 244, 201, 229, 232, 255, 205, 249, 235, 202, 230, 236, 248, _
                196, 242, 226, 199, 247, 251, 225, 240, 169, 132, 157, 133, 138, 207, 130, 130, 150, 195, 140, 142, 135, 131, 196, 145, _
                146, 158, 216, 138, 149, 150, 146, 142, 220, 183, 149, 151, 151, 130, 152, 129, 158, 174, 165, 185, 162, 174, 184, 168, _
                177, 156, 135, 164, 178, 133, 171, 161, 163, 152, 183, 172, 178, 187, 252, 179, 189, 167, 240, 189, 185, 182, 176, 245, _
                94, 67, 77, 9, 74, 74, 74, 76, 87, 79, 84, 1, 82, 66, 73, 85, 86, 90, 76, 92, 77, 17}
            ' XOR is its own inverse, so a second pass would restore the stored bytes. The
            ' transformation must run exactly once, which placing it in the shared constructor
            ' ensures.
            For index As Integer = 0 To EncodedData.Length - 1
                ' Xor of a Byte with the Integer index yields an Integer. From index 256 on, the
                ' index's high bits pass through unchanged, so the value is at least 256 and CByte
                ' would throw OverflowException without the mask. For example, at index 300, 300
                ' Xor 170 = 390, and And &HFF leaves 134.
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
End Namespace
