' Round-trips a row's set of stored parameters through XML. StoredParamCollection is the row
' element, carrying a row id and object name as attributes, with one child element per
' StoredParam, each holding name, value, old value, table and key flag as attributes. ToXML and
' FromXML run XmlSerializer on the whole collection, which calls its ReadXml and WriteXml, and
' those serialize each StoredParam with a separate serializer. Values come back as strings, so
' their original types are not restored. Option Compare Text makes the element-name test in
' ReadXml case-insensitive.
Option Compare Text
Option Explicit On
Option Strict On

Imports System
Imports System.Data.Common
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
Imports OBRIVIA.Utilities.General

Namespace OBRIVIA.Data

    ''' <summary>
    ''' This class encapsulates XML serialization methods for manipulating collections of StoredParam (inherits from Dictionary)
    ''' </summary>
    <Serializable(), System.Xml.Serialization.XmlRoot(ElementName:="Row")>
    Public Class StoredParamCollection
        Inherits ClassCollection(Of StoredParam)
        Implements IXmlSerializable

        ''' <summary>
        ''' Both are written as attributes of the row element and read back from it.
        ''' </summary>
        Public rowId, ObjectName As String

        Public Sub New(RowIdentifier As String, Name As String)
            rowId = RowIdentifier
            ObjectName = Name
        End Sub

        Public Sub New()
        End Sub

#Region "IXmlSerializable Members"

#Region "XML Methods"

        Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
            ' Do not implement this method (The schema is never used)
            Return Nothing
        End Function

        Public Sub ReadXml(reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
            Dim serializer As XmlSerializer
            Dim storedParameter As StoredParam
            serializer = New XmlSerializer(GetType(StoredParam))
            rowId = reader.GetAttribute(Resources.StringTable.GetString92())
            ObjectName = reader.GetAttribute(Resources.StringTable.GetString93())
            ' The first Read moves off the row element onto its first child. The loop ends at the
            ' first node whose name differs, including whitespace nodes or an end tag.
            Do While reader.Read AndAlso reader.Name = Resources.StringTable.GetString96()
                ' deserialize the object
                storedParameter = DirectCast(serializer.Deserialize(reader), StoredParam)
                ' add it to the current collection
                Me.Add(reader.GetAttribute(Resources.StringTable.GetString94()) & Resources.StringTable.GetString19() & reader.GetAttribute(Resources.StringTable.GetString95()), storedParameter)
            Loop
        End Sub

        Public Sub WriteXml(writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
            ' Write properties and fields whose value has been modified
            Dim serializer As XmlSerializer = New XmlSerializer(GetType(StoredParam))
            ' The attributes are written before any child element, as XmlWriter needs attributes
            ' ahead of content.
            writer.WriteAttributeString(Resources.StringTable.GetString92(), rowId)
            writer.WriteAttributeString(Resources.StringTable.GetString93(), ObjectName)
            For Each storedParameter As StoredParam In Me.Values
                serializer.Serialize(writer, storedParameter)
            Next
        End Sub

#End Region

#Region "JSON Methods"
        Public Function ToXML() As String

            Using sw As New StringWriter()
                ' Me.GetType is used so a derived collection is serialized as its own type; this
                ' triggers WriteXml above.
                Dim serializer As XmlSerializer = New XmlSerializer(Me.GetType)
                serializer.Serialize(sw, Me)
                Return sw.ToString
            End Using

        End Function

        Public Shared Function FromXML(XmlText As String) As StoredParamCollection
            ' Blank or whitespace-only input returns Nothing rather than throwing; malformed XML
            ' throws from the serializer.
            If String.IsNullOrWhiteSpace(XmlText) Then
                Return Nothing
            End If

            Using sr As New StringReader(XmlText)
                Dim serializer As XmlSerializer = New XmlSerializer(GetType(StoredParamCollection))
                Return DirectCast(serializer.Deserialize(sr), StoredParamCollection)
            End Using

        End Function
#End Region


#End Region

    End Class


    ''' <summary>
    ''' This class encapsulates the definition of a stored parameter. This means, a column name in the table, its current value and old value.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(), System.Xml.Serialization.XmlRoot(ElementName:="Property")> _
    Public Class StoredParam
        Implements IXmlSerializable
        Public Name As String
        Public Value As Object
        Public OldValue As Object
        Public TableName As String
        Public IsKey As Boolean

        Public Sub New()
            Name = Resources.StringTable.GetString5()
            Value = Nothing
            OldValue = Nothing
            TableName = Resources.StringTable.GetString5()
        End Sub

        Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
            Return Nothing
        End Function

        ''' <summary>
        ''' Every attribute is read as a string, so Value and OldValue stay strings after reading,
        ''' and a missing attribute leaves Nothing.
        ''' </summary>
        Public Sub ReadXml(reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
            Name = reader.GetAttribute(Resources.StringTable.GetString95())
            Value = reader.GetAttribute(Resources.StringTable.GetString97())
            OldValue = reader.GetAttribute(Resources.StringTable.GetString98())
            TableName = reader.GetAttribute(Resources.StringTable.GetString94())
            IsKey = CBool(reader.GetAttribute(Resources.StringTable.GetString99()))
        End Sub

        Public Sub WriteXml(writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
            writer.WriteAttributeString(Resources.StringTable.GetString95(), Name)
            ' A DateTime value is written with format fragment 100 in the invariant culture, so
            ' the text does not depend on the machine's culture. OldValue is written only when not
            ' blank and must then convert with CDate.
            If TypeOf (Value) Is DateTime Then
                writer.WriteAttributeString(Resources.StringTable.GetString97(), CDate(Value).ToString(Resources.StringTable.GetString100(), Global.System.Globalization.CultureInfo.InvariantCulture))
                If Not Util.IsBlank(OldValue) Then
                    writer.WriteAttributeString(Resources.StringTable.GetString98(), CDate(OldValue).ToString(Resources.StringTable.GetString100(), Global.System.Globalization.CultureInfo.InvariantCulture))
                End If
            ElseIf TypeOf (Value) Is Decimal Then
                ' Decimals use a format whose decimal separator is fragment 19, so the text does
                ' not follow the current culture. A blank value or old value is left out, and
                ' reads back as Nothing.
                Dim numberFormat As New Globalization.NumberFormatInfo
                numberFormat.NumberDecimalSeparator = Resources.StringTable.GetString19()
                If Not Util.IsBlank(Value) Then
                    writer.WriteAttributeString(Resources.StringTable.GetString97(), CDec(Value).ToString(numberFormat))
                End If
                If Not Util.IsBlank(OldValue) Then
                    writer.WriteAttributeString(Resources.StringTable.GetString98(), CDec(OldValue).ToString(numberFormat))
                End If
            Else
                If Not Util.IsBlank(Value) Then
                    writer.WriteAttributeString(Resources.StringTable.GetString97(), Value.ToString)
                End If
                If Not Util.IsBlank(OldValue) Then
                    writer.WriteAttributeString(Resources.StringTable.GetString98(), OldValue.ToString)
                End If
            End If
            ' Table name and key flag are always written; the flag is written as "True" or
            ' "False", which CBool parses on reading.
            writer.WriteAttributeString(Resources.StringTable.GetString94(), TableName)
            writer.WriteAttributeString(Resources.StringTable.GetString99(), IsKey.ToString)
        End Sub
    End Class

End Namespace
