Imports System.Runtime.InteropServices

' Global.Common.StringTable, as this part's files name it. Common is a class, not a namespace, so that it
' does not stand beside System.Data.Common where other parts write Common.DbCommand.
Namespace Global
Friend Class Common

        <StructLayout(LayoutKind.Auto, CharSet:=CharSet.Auto)>
        Friend Class StringTable

            Friend Shared EncodedData As Byte()
            Friend Shared DecodedStrings As String()

            Private Shared Function Decode(index As Integer, offset As Integer, length As Integer) As String
                Dim text As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
                DecodedStrings(index) = text
                Return text
            End Function

            Public Shared Function GetEntry52() As String
                Return If(DecodedStrings(52), Decode(52, 0, 8))
            End Function

            Public Shared Function GetEntry62() As String
                Return If(DecodedStrings(62), Decode(62, 8, 1))
            End Function

            Shared Sub New()
                DecodedStrings = New String(62) {}
                EncodedData = New Byte() {254, 196, 251, 221, 220, 198, 194, 202, 143}
                For index As Integer = 0 To EncodedData.Length - 1
                    EncodedData(index) = CByte((EncodedData(index) Xor index Xor 170) And &HFF)
                Next
            End Sub

        End Class
End Class
End Namespace
