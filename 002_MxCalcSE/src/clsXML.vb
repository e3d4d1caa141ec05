' Reads and writes single text values in an XML file under AppPath(), found by a category element
' name and a child node name. Read_XML streams through the file with XmlTextReader. Write_XML
' loads the file into a DataSet and rewrites the whole file.
Imports System.IO
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel


Public Class clsXML

    Public Shared Function Read_XML(ByVal file As String, ByVal category As String, ByVal node As String) As String
        Dim tmp_string As String
        Dim reader As XmlTextReader = New XmlTextReader(AppPath() + file)

        reader.XmlResolver = Nothing
        reader.WhitespaceHandling = WhitespaceHandling.None
        Try

        Do While reader.Read()
            ' The inner loop is not limited to the category element. It reads on to the end of the
            ' document and takes the first later node with the given name.
            If reader.NodeType = XmlNodeType.Element And StrComp(reader.Name, category) = 0 Then
                Do While reader.Read
                    If StrComp(reader.Name, node) = 0 Then
                        ' The reader is closed here before the GoTo; the Finally below closes it again harmlessly.
                        tmp_string = reader.ReadElementString
                        reader.Close()
                        GoTo 1
                    End If
                Loop
            End If
        Loop
        Finally
        reader.Close()
        End Try
1:
        ' Returns Nothing when no matching node is found.
        Return tmp_string

    End Function
    Public Shared Sub Write_XML(ByVal file As String, ByVal Category As String, ByVal Node As String, ByVal value As String)

        Dim ds As New DataSet()
        ds.ReadXml(AppPath() + file)
        Dim xml As String = ds.GetXml
        Dim dt As DataTable
        Dim dr As DataRow
        Dim item As Integer
        For Each dt In ds.Tables
            ' Every row of the matching table gets the new value, so repeated category elements
            ' are all updated. If no table or column matches, the data is written back without
            ' changes.
            If StrComp(dt.TableName, Category) = 0 Then
                For Each dr In dt.Rows
                    For item = 0 To dt.Columns.Count - 1
                        If StrComp(dt.Columns(item).Caption, Node) = 0 Then
                            dr.Item(item) = value
                            Exit For

                        End If

                    Next
                Next
            End If
        Next
        ds.WriteXml(AppPath() + file)
    End Sub


End Class
