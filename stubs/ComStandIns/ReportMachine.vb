' Stand-in for the ReportMachine report engine (My_ReportMachine.ReportMachine): not the real product.
' It draws nothing: whatever it is asked to preview, print or design it writes as text - the action,
' the template file's text and every data set it was given - to <template name>.txt beside the template.

Namespace My_ReportMachine
    Public Class ReportMachine
        Private ReadOnly data As New List(Of KeyValuePair(Of String, ADODB.Recordset))
        Public SerialNumber As String = ""

        Public Sub MCreate(mode As Integer)
            data.Clear()
        End Sub

        Public Sub MAddSn(sn As String)
            SerialNumber = sn
        End Sub

        Public Sub MAddData(rs As ADODB.Recordset, name As String)
            data.Add(New KeyValuePair(Of String, ADODB.Recordset)(name, rs))
        End Sub

        Public Sub MClearData()
            data.Clear()
        End Sub

        ''' <summary>Clears the report variables; this stand-in holds none.</summary>
        Public Sub MClearV()
        End Sub

        Public Sub MPreview(file As String)
            Write("Preview", file)
        End Sub

        Public Sub MPrint(file As String)
            Write("Print", file)
        End Sub

        Public Sub MPrintNoShow(file As String, printer As String, copies As Integer)
            Write("Print to " & printer, file)
        End Sub

        ''' <summary>Writes as the others do and leaves the template as it is, as a designer closed unchanged.</summary>
        Public Sub MDesign(file As String)
            Write("Design", file)
        End Sub

        Public Sub MClose()
            data.Clear()
        End Sub

        Private Sub Write(action As String, file As String)
            Dim s As New StringBuilder
            s.AppendLine(action & " " & file)
            s.AppendLine("[Template]")
            s.AppendLine(If(IO.File.Exists(file), IO.File.ReadAllText(file, Encoding.UTF8), ""))
            For Each d In data
                Dim rs = d.Value
                Dim names As New List(Of String)
                For i As Integer = 0 To rs.Fields.Count - 1
                    names.Add(rs.Fields(i).Name)
                Next
                s.AppendLine("[" & d.Key & "] " & String.Join(vbTab, names))
                rs.MoveFirst()
                Do Until rs.EOF
                    Dim vals As New List(Of String)
                    For i As Integer = 0 To rs.Fields.Count - 1
                        vals.Add(String.Format(CultureInfo.InvariantCulture, "{0}", rs.Fields(i).Value))
                    Next
                    s.AppendLine(String.Join(vbTab, vals))
                    rs.MoveNext()
                Loop
            Next
            IO.File.WriteAllText(Path.ChangeExtension(file, ".txt"), s.ToString, Encoding.UTF8)
        End Sub
    End Class
End Namespace
