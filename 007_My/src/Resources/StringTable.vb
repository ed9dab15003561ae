' Holds 41 UTF-8 strings packed end to end in one byte array, which the shared constructor
' transforms in place and the accessors then decode lazily, one index at a time. Each TextN
' accessor passes a fixed index, byte offset and byte length to Decode. Decode converts that slice
' and caches the result in DecodedStrings, so later calls return the cached string without reading
' the bytes again. The runtime runs the shared constructor on first use of the class, so both
' arrays are ready before any accessor reads them.
Imports System.Runtime.InteropServices

Namespace Resources
    <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
    Friend Class StringTable

        ''' <summary>
        ''' Holds the transformed bytes once the shared constructor has run; offsets passed to
        ''' Decode index into this transformed array.
        ''' </summary>
        Friend Shared EncodedData As Byte()
        ''' <summary>
        ''' Cache indexed by accessor number; a Nothing slot means that string has not been decoded
        ''' yet.
        ''' </summary>
        Friend Shared DecodedStrings As String()

        ''' <summary>
        ''' Offset and length count bytes, not characters, so a slice containing multi-byte UTF-8
        ''' sequences yields a shorter string, and a slice running past the array end makes
        ''' GetString throw. Storing the text before returning it is what lets each accessor decode
        ''' its slice at most once.
        ''' </summary>
        Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
            Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            DecodedStrings(index) = text
            Return text
        End Function

        ''' <summary>
        ''' The two-argument If evaluates Decode only when the cached slot is Nothing; Text0 covers
        ''' bytes 0 through 6, and each following accessor starts where the previous one ended, e.g.
        ''' 7 + 4 = 11 for Text2.
        ''' </summary>
        Public Shared Function Text0() As String
            Return If(DecodedStrings(0), Decode(0, 0, 7))
        End Function

        Public Shared Function Text1() As String
            Return If(DecodedStrings(1), Decode(1, 7, 4))
        End Function

        Public Shared Function Text2() As String
            Return If(DecodedStrings(2), Decode(2, 11, 5))
        End Function

        Public Shared Function Text3() As String
            Return If(DecodedStrings(3), Decode(3, 16, 6))
        End Function

        Public Shared Function Text4() As String
            Return If(DecodedStrings(4), Decode(4, 22, 6))
        End Function

        Public Shared Function Text5() As String
            Return If(DecodedStrings(5), Decode(5, 28, 6))
        End Function

        Public Shared Function Text6() As String
            ' Zero length gives an empty string, which is not Nothing, so it is cached like any
            ' other; Text7 therefore also starts at 34.
            Return If(DecodedStrings(6), Decode(6, 34, 0))
        End Function

        Public Shared Function Text7() As String
            Return If(DecodedStrings(7), Decode(7, 34, 7))
        End Function

        Public Shared Function Text8() As String
            Return If(DecodedStrings(8), Decode(8, 41, 8))
        End Function

        Public Shared Function Text9() As String
            Return If(DecodedStrings(9), Decode(9, 49, 18))
        End Function

        Public Shared Function Text10() As String
            Return If(DecodedStrings(10), Decode(10, 67, 10))
        End Function

        Public Shared Function Text11() As String
            Return If(DecodedStrings(11), Decode(11, 77, 3))
        End Function

        Public Shared Function Text12() As String
            Return If(DecodedStrings(12), Decode(12, 80, 8))
        End Function

        Public Shared Function Text13() As String
            Return If(DecodedStrings(13), Decode(13, 88, 10))
        End Function

        Public Shared Function Text14() As String
            Return If(DecodedStrings(14), Decode(14, 98, 36))
        End Function

        Public Shared Function Text15() As String
            Return If(DecodedStrings(15), Decode(15, 134, 2))
        End Function

        Public Shared Function Text16() As String
            Return If(DecodedStrings(16), Decode(16, 136, 5))
        End Function

        Public Shared Function Text17() As String
            Return If(DecodedStrings(17), Decode(17, 141, 1))
        End Function

        Public Shared Function Text18() As String
            Return If(DecodedStrings(18), Decode(18, 142, 1))
        End Function

        Public Shared Function Text19() As String
            Return If(DecodedStrings(19), Decode(19, 143, 1))
        End Function

        Public Shared Function Text20() As String
            Return If(DecodedStrings(20), Decode(20, 144, 1))
        End Function

        Public Shared Function Text21() As String
            Return If(DecodedStrings(21), Decode(21, 145, 5))
        End Function

        Public Shared Function Text22() As String
            Return If(DecodedStrings(22), Decode(22, 150, 24))
        End Function

        Public Shared Function Text23() As String
            Return If(DecodedStrings(23), Decode(23, 174, 2))
        End Function

        Public Shared Function Text24() As String
            Return If(DecodedStrings(24), Decode(24, 176, 1))
        End Function

        Public Shared Function Text25() As String
            Return If(DecodedStrings(25), Decode(25, 177, 2))
        End Function

        Public Shared Function Text26() As String
            Return If(DecodedStrings(26), Decode(26, 179, 15))
        End Function

        Public Shared Function Text27() As String
            Return If(DecodedStrings(27), Decode(27, 194, 1))
        End Function

        Public Shared Function Text28() As String
            Return If(DecodedStrings(28), Decode(28, 195, 7))
        End Function

        Public Shared Function Text29() As String
            Return If(DecodedStrings(29), Decode(29, 202, 1))
        End Function

        Public Shared Function Text30() As String
            Return If(DecodedStrings(30), Decode(30, 203, 8))
        End Function

        Public Shared Function Text31() As String
            Return If(DecodedStrings(31), Decode(31, 211, 3))
        End Function

        Public Shared Function Text32() As String
            Return If(DecodedStrings(32), Decode(32, 214, 1))
        End Function

        Public Shared Function Text33() As String
            Return If(DecodedStrings(33), Decode(33, 215, 1))
        End Function

        Public Shared Function Text34() As String
            Return If(DecodedStrings(34), Decode(34, 216, 1))
        End Function

        Public Shared Function Text35() As String
            Return If(DecodedStrings(35), Decode(35, 217, 6))
        End Function

        Public Shared Function Text36() As String
            Return If(DecodedStrings(36), Decode(36, 223, 3))
        End Function

        Public Shared Function Text37() As String
            Return If(DecodedStrings(37), Decode(37, 226, 12))
        End Function

        Public Shared Function Text38() As String
            Return If(DecodedStrings(38), Decode(38, 238, 1))
        End Function

        Public Shared Function Text39() As String
            Return If(DecodedStrings(39), Decode(39, 239, 28))
        End Function

        Public Shared Function Text40() As String
            ' The last slice ends at 267 + 24 = 291, which is the length of EncodedData, so every
            ' byte belongs to exactly one accessor.
            Return If(DecodedStrings(40), Decode(40, 267, 24))
        End Function

        ''' <summary>
        ''' Runs once before any shared member is used, so accessors never see untransformed bytes
        ''' or an unallocated cache.
        ''' </summary>
        Shared Sub New()
            ' An upper bound of 40 gives 41 slots, one for each accessor from Text0 through
            ' Text40.
            DecodedStrings = New String(40) {}
            EncodedData = New Byte() {233, 249, 241, 250, 250, 238, 224, 250, 237, 241, 228, 228, 254, 228, 225, 233, 255, 227, 251, 252, 242, 237, 249, 229, 241, 246, 252, 230, 196, 210, 196, 218, 248, 255, 221, 250, 235, 253, 172, 196, 230, 211, 225, 242, 245, 240, 235, 247, 254, 202, 221, 198, 210, 240, 251, 242, 252, 195, 226, 254, 230, 242, 230, 225, 131, 142, 155, 170, 129, 131, 128, 136, 129, 151, 137, 142, 136, 180, 129, 145, 170, 137, 151, 143, 151, 155, 153, 143, 191, 160, 191, 189, 179, 179, 182, 166, 155, 135, 141, 187, 188, 160, 190, 237, 177, 166, 180, 181, 175, 169, 163, 229, 153, 169, 161, 170, 170, 190, 176, 253, 160, 182, 160, 190, 164, 163, 167, 245, 90, 74, 90, 72, 67, 92, 3, 2, 13, 12, 14, 11, 2, 42, 46, 44, 26, 27, 121, 119, 122, 31, 121, 79, 64, 92, 66, 17, 90, 88, 85, 81, 99, 101, 111, 41, 124, 106, 124, 98, 112, 119, 32, 122, 54, 122, 44, 37, 56, 59, 49, 106, 123, 115, 121, 126, 102, 51, 58, 49, 112, 101, 123, 120, 74, 48, 53, 54, 40, 6, 0, 25, 7, 17, 27, 62, 32, 14, 8, 17, 31, 9, 86, 4, 67, 4, 1, 85, 91, 83, 49, 63, 50, 87, 92, 14, 52, 11, 51, 55, 102, 20, 18, 54, 63, 30, 107, 104, 56, 58, 56, 0, 40, 41, 55, 43, 126, 54, 50, 125, 2, 33, 63, 50, 51, 36, 39, 6, 222, 217, 193, 199, 201, 255, 205, 223, 195, 206, 211, 228, 212, 213, 203, 215, 154, 210, 214, 153, 249, 218, 200, 239, 215, 195, 223, 195, 194, 228, 192, 199, 239, 234, 229}
            ' Each byte is transformed in place using its own position in the array, so moving
            ' bytes would change the result, and a slice converts correctly only after this loop
            ' has covered it.
            For index As Integer = 0 To EncodedData.Length - 1
                ' Xor with an Integer index widens the value to Integer. From index 256 upward,
                ' bit 8 or higher can be set, so And &HFF keeps only the low eight bits and CByte
                ' cannot overflow.
                EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
            Next
        End Sub

    End Class
End Namespace
