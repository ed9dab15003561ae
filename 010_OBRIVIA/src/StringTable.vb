''' <summary>
''' The part's files call their table Resources.StringTable as StringTable. Inside the root namespace and in
''' AppAccessors these classes are found before 006's global namespace StringTable, which would hide it.
''' </summary>
Friend Class StringTable
    Inherits Global.Resources.StringTable
End Class

Namespace Global.AppAccessors
    Friend Class StringTable
        Inherits Global.Resources.StringTable
    End Class
End Namespace
