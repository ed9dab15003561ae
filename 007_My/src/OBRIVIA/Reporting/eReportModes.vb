' Report output modes with explicit values; PDF is 3 despite coming last.
Namespace OBRIVIA.Reporting
    Public Enum eReportModes As Integer
        CRYSTAL = 0
        WORD = 1
        EXCEL = 2
        EXCELR = 4
        EXCELW = 5
        PDF = 3
    End Enum
End Namespace
