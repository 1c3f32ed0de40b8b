''' <summary>
''' Loads the fields of a data structure from an XML file into six grids and turns the grids back
''' into one delimited string for XML_Gen. The XML file is either picked by the user or is the
''' newest file that RFID.exe leaves in READED after reading a tag. Oeffnen clears every grid before
''' XML_Auslesen refills them, so rows from an earlier file never stay behind. Lang runs on load and
''' again after the language toggle has written the other language name into RFIDDatenstruktur.ini.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lang()
    End Sub

    '------------------------------------
    ' Belegung der Datenstruktur --------
    '------------------------------------
    Public Sub ProzV()
        ' Capped at DSTotal so the bar stops at full, while the label still shows the real length,
        ' e.g. "…: 2100 / 2000".
        ProgressBar1.Value = Math.Min(DSLang, DSTotal)
        Label1.Text = strLB1 + ": " + CStr(DSLang) + " / " + CStr(DSTotal)
    End Sub

    Private Sub LangToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LangToolStripMenuItem1.Click
        Dim strFil As String = My.Application.Info.DirectoryPath.ToString + "\RFIDDatenstruktur.ini"
        ' Bezeichnung becomes Description, and any other value, an empty one included, becomes
        ' Bezeichnung; Lang then rereads the file.
        INI.Schreiben("System", "LANG", IIf(LeseIni("LANG") = "Bezeichnung", "Description", "Bezeichnung"), strFil)
        Lang()
    End Sub

    Private Sub VersionswechselToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionswechselToolStripMenuItem.Click
        ' Any title other than the plain one, the admin title included, goes back to
        ' "MemoryMotor2.0".
        Me.Text = IIf(Me.Text = "MemoryMotor2.0", "MemoryMotor2.0 Adminversion", "MemoryMotor2.0")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Oeffnen(OpenFileDialog1.FileName)
        End If
    End Sub

    '------------------------------------
    ' TAG lesen über RFID.exe -----------
    '------------------------------------
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim strPfad As String = My.Application.Info.DirectoryPath.ToString + "\"
        ' The argument FALSE makes RFID.exe read the tag; redirecting its output requires
        ' UseShellExecute = False.
        Dim p As Process = Process.Start(New ProcessStartInfo(strPfad + "RFID.exe", "FALSE") With {
            .CreateNoWindow = True, .RedirectStandardOutput = True, .UseShellExecute = False})
        ' The first output line is the tag ID on success, else the error message.
        Dim msg As String = p.StandardOutput.ReadToEnd().Split(vbCrLf.ToCharArray())(0)
        ' WaitForExit comes after ReadToEnd, so the child can never block on a full output pipe
        ' while this side waits for it to exit.
        p.WaitForExit()
        p.Dispose()
        ' A tag ID such as 66051 is numeric, and an error text is not.
        If IsNumeric(msg) Then
            ' The file names begin with the time, so the greatest is the newest.
            Oeffnen(IO.Directory.GetFiles(strPfad + "READED", "*.xml").Max())
        Else
            ' The message is the first output line, which holds RFID.exe's own error text.
            MessageBox.Show("Der RFID-TAG konnte nicht gelesen werden!" + vbCrLf + msg, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        XML_Gen(DSString())
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    '------------------------------------
    ' XML-Datei in die Listen -----------
    '------------------------------------
    Public Sub Oeffnen(ByVal strDatei As String)
        ' Every grid is emptied, because XML_Auslesen only adds rows.
        For Each dgv As DataGridView In {DataGridView1, DataGridView2, DataGridView3, DataGridView4, DataGridView5, DataGridView6}
            dgv.Rows.Clear()
        Next
        ' Using closes the file even if XML_Auslesen throws.
        Using openStream As IO.Stream = IO.File.OpenRead(strDatei)
            XML_Auslesen(openStream)
        End Using
    End Sub

    '------------------------------------
    ' Listen -> String für XML_Gen ------
    '------------------------------------
    ''' <summary>
    ''' The reverse of XML_Auslesen: name=value for each row with a name, joined by StrSeperator.
    ''' Wartung and Umbau parts are joined by WUSeperator, PolVar parts by PolVarSeperator, and
    ''' empty trailing parts are left off.
    ''' </summary>
    Public Function DSString() As String
        Dim listDS As New List(Of String)
        ' The order of the grids sets the order of the fields, IDNR first and DSLANG last.
        For Each dgv As DataGridView In {DataGridView6, DataGridView1, DataGridView2, DataGridView3, DataGridView4, DataGridView5}
            ' WUSeperator is a character code, so Chr turns it into text, while PolVarSeperator is
            ' used as it stands.
            Dim strSep As String = IIf(dgv Is DataGridView1, PolVarSeperator, Chr(WUSeperator))
            For Each row As DataGridViewRow In dgv.Rows
                ' Column 1 holds the code, and rows without a code are skipped, as is the grid's
                ' empty new row.
                If row.IsNewRow OrElse CStr(row.Cells(1).Value) = "" Then Continue For
                Dim teile As New List(Of String)
                ' Column 0 is only the label, so the values start at column 2.
                For intCol As Integer = 2 To dgv.ColumnCount - 1
                    teile.Add(CStr(row.Cells(intCol).Value))
                Next
                ' At least one part is kept, so a row with no values still gives "ANLAGE=", and
                ' "", "01.02.2021", "" gives "¶01.02.2021".
                While teile.Count > 1 AndAlso teile(teile.Count - 1) = ""
                    teile.RemoveAt(teile.Count - 1)
                End While
                listDS.Add(CStr(row.Cells(1).Value) + "=" + String.Join(strSep, teile))
            Next
        Next
        Return String.Join(ChrW(StrSeperator), listDS)
    End Function

End Class
