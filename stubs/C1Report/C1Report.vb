' Stand-in for ComponentOne's C1Report and PdfExporter (a report renderer that can't be had here):
' only the members BpEngine4 calls. Load reads a plain layout XML:
'   <Reports>
'     <Report Name="..">
'       <DataSource ConnectionString=".." RecordSource="Select .. Where X = [@1]" />
'       <Field Name=".." Text="column name or literal text" />
'       <Field Name=".." Subreport="name of another Report in the same XML" />
'     </Report>
'   </Reports>
' Export raises InitializeParametersDialog with one parameter per [@name] of the record source,
' runs the record source over SqlClient and writes a one-page PDF of the document name and the
' records' field values.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace C1.C1Report

    Public Class C1Report
        Implements IDisposable

        Public Event InitializeParametersDialog(sender As Object, e As DialogEventArgs)
        Public ReadOnly Property Document As New System.Drawing.Printing.PrintDocument()
        Public ReadOnly Property DataSource As New DataSource()
        Public ReadOnly Property Fields As New List(Of Field)()

        Public Sub Load(doc As XmlDocument, reportName As String)
            Dim reports As XmlNodeList = doc.SelectNodes("//Report")
            Dim node As XmlElement = Nothing
            For Each r As XmlElement In reports
                If String.Equals(r.GetAttribute("Name"), reportName, StringComparison.OrdinalIgnoreCase) Then node = r
            Next
            If node Is Nothing AndAlso reports.Count = 1 Then node = CType(reports(0), XmlElement)
            If node Is Nothing Then Throw New ArgumentException("Report '" & reportName & "' not found in the layout.")
            Document.DocumentName = node.GetAttribute("Name")
            Dim ds As XmlElement = CType(node.SelectSingleNode("DataSource"), XmlElement)
            If ds IsNot Nothing Then
                DataSource.ConnectionString = ds.GetAttribute("ConnectionString")
                DataSource.RecordSource = ds.GetAttribute("RecordSource")
            End If
            Fields.Clear()
            For Each f As XmlElement In node.SelectNodes("Field")
                Dim fld As New Field With {.Name = f.GetAttribute("Name"), .Text = f.GetAttribute("Text")}
                If f.HasAttribute("Subreport") Then
                    fld.Subreport = New C1Report()
                    fld.Subreport.Load(doc, f.GetAttribute("Subreport"))
                End If
                Fields.Add(fld)
            Next
        End Sub

        ' The text lines of the records; the parameters dialog is raised once, by the main report.
        Friend Function RenderLines(values As Dictionary(Of String, Object)) As List(Of String)
            Dim lines As New List(Of String)()
            Dim sql As String = DataSource.RecordSource
            If values Is Nothing Then
                values = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                Dim e As New DialogEventArgs()
                For Each m As Match In Regex.Matches(sql, "\[(@\w+)\]")
                    If Not values.ContainsKey(m.Groups(1).Value) Then
                        values(m.Groups(1).Value) = Nothing
                        e.Parameters.Add(New ReportParameter With {.Name = m.Groups(1).Value, .Type = GetType(String)})
                    End If
                Next
                e.ShowDialog = e.Parameters.Count > 0
                RaiseEvent InitializeParametersDialog(Me, e)
                If e.ShowDialog Then Throw New InvalidOperationException("The report parameters need a dialog, which is not available here.")
                For Each p As ReportParameter In e.Parameters
                    values(p.Name) = p.Value
                Next
            End If
            If String.IsNullOrWhiteSpace(sql) Then Return lines
            ' SqlClient takes no OLE DB provider name.
            Dim cn As String = Regex.Replace(DataSource.ConnectionString, "(^|;)\s*Provider\s*=[^;]*", "", RegexOptions.IgnoreCase)
            Using conn As New SqlConnection(cn.Trim(";"c)), cmd As New SqlCommand(Regex.Replace(sql, "\[(@\w+)\]", "$1"), conn)
                For Each m As Match In Regex.Matches(sql, "\[(@\w+)\]")
                    If Not cmd.Parameters.Contains(m.Groups(1).Value) Then
                        Dim v As Object = Nothing
                        values.TryGetValue(m.Groups(1).Value, v)
                        cmd.Parameters.AddWithValue(m.Groups(1).Value, If(v, DBNull.Value))
                    End If
                Next
                conn.Open()
                Dim rows As New List(Of Dictionary(Of String, Object))()
                Using rd As SqlDataReader = cmd.ExecuteReader()
                    Do While rd.Read()
                        Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                        For i As Integer = 0 To rd.FieldCount - 1
                            row(rd.GetName(i)) = rd.GetValue(i)
                        Next
                        rows.Add(row)
                    Loop
                End Using
                For Each row In rows
                    For Each f As Field In Fields
                        If f.Subreport IsNot Nothing Then
                            For Each s As String In f.Subreport.RenderLines(values)
                                lines.Add("    " & s)
                            Next
                        ElseIf row.ContainsKey(f.Text) Then
                            lines.Add(f.Name & ": " & Convert.ToString(row(f.Text)))
                        Else
                            lines.Add(f.Text)
                        End If
                    Next
                    lines.Add("")
                Next
            End Using
            Return lines
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Document.Dispose()
        End Sub
    End Class

    Public Class DataSource
        Public Property ConnectionString As String = ""
        Public Property RecordSource As String = ""
    End Class

    Public Class Field
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Subreport As C1Report
    End Class

    Public Class DialogEventArgs
        Inherits EventArgs
        Public ReadOnly Property Parameters As New List(Of ReportParameter)()
        Public Property ShowDialog As Boolean
    End Class

    Public Class ReportParameter
        Public Property Name As String = ""
        Public Property Value As Object
        Public Property Type As Type = GetType(String)
    End Class

End Namespace

Namespace C1.C1Preview.Export

    Public Class ExportProvider
        Public ReadOnly Property CanExportToStream As Boolean = True
    End Class

    Public Class PdfExporter
        Public Property Document As Object
        Public Property ShowOptions As Boolean = True
        Public Property EmbedTrueTypeFonts As Boolean
        Public Property Preview As Boolean = True
        Public ReadOnly Property ExportProvider As New ExportProvider()

        Public Sub Export(stream As Stream)
            Dim rpt As C1.C1Report.C1Report = CType(Document, C1.C1Report.C1Report)
            Dim lines As List(Of String) = rpt.RenderLines(Nothing)
            ' One page, A4, Helvetica: the title then as many lines as fit.
            Dim text As New StringBuilder("BT /F1 16 Tf 50 790 Td (" & PdfText(rpt.Document.DocumentName) & ") Tj /F1 10 Tf 14 TL T* ")
            For i As Integer = 0 To Math.Min(lines.Count, 52) - 1
                text.Append("T* (" & PdfText(lines(i)) & ") Tj ")
            Next
            text.Append("ET")
            Dim objs As String() = {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
                "<< /Length " & text.Length & " >>" & vbLf & "stream" & vbLf & text.ToString() & vbLf & "endstream"}
            Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)()
            For i As Integer = 0 To objs.Length - 1
                offsets.Add(pdf.Length)
                pdf.Append((i + 1) & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
            Next
            Dim xref As Integer = pdf.Length
            pdf.Append("xref" & vbLf & "0 " & (objs.Length + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o As Integer In offsets
                pdf.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            pdf.Append("trailer" & vbLf & "<< /Size " & (objs.Length + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            ' Latin-1 keeps one byte a character, so the offsets above are byte offsets.
            Dim bytes As Byte() = Encoding.GetEncoding(28591).GetBytes(pdf.ToString())
            stream.Write(bytes, 0, bytes.Length)
        End Sub

        Private Shared Function PdfText(s As String) As String
            s = If(s, "")
            If s.Length > 95 Then s = s.Substring(0, 92) & "..."
            Dim sb As New StringBuilder()
            For Each c As Char In s
                If c = "\"c OrElse c = "("c OrElse c = ")"c Then sb.Append("\"c)
                sb.Append(If(AscW(c) < 32 OrElse AscW(c) > 255, "?"c, c))
            Next
            Return sb.ToString()
        End Function
    End Class

End Namespace
