Imports System.IO
Imports MemoryMotorDS2
Imports Xunit

''' <summary>
''' Drives the window through Form1's default instance, the one Module1 fills, shown under Xvfb.
''' </summary>
Public Class MemoryMotorTests
    ''' <summary>
    ''' The folder holding the built app, where the ini file and the XML fixtures live.
    ''' </summary>
    Private ReadOnly strDir As String = Path.GetDirectoryName(GetType(MemoryMotorTests).Assembly.Location) + Path.DirectorySeparatorChar
    ''' <summary>
    ''' Formatted in the current culture, the way the form writes the date of added maintenance and
    ''' conversion rows.
    ''' </summary>
    Private ReadOnly strToday As String = CStr(Now.Date)

    Private ReadOnly Property Form As Form1
        Get
            ' The default instance: once it is set to Nothing, the next read creates a new form.
            Return MemoryMotorDS2.My.MyProject.Forms.Form1
        End Get
    End Property

    Public Sub New()
        ' xUnit builds a new class instance for each test, so each test starts with German labels.
        INI.Schreiben("System", "LANG", "Bezeichnung", strDir + "RFIDDatenstruktur.ini")
        Form.Show()
        File.WriteAllText(strDir + "open.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><Kundendaten><item><DSLANG>0100</DSLANG>" &
            "<IDNR>4711</IDNR><POLVAR>4/B/400/50</POLVAR><KUNDE>Stadtwerke</KUNDE><WART1>ZW¶12.03.2020¶Lager</WART1>" &
            "<UMBAU2>¶01.02.2021</UMBAU2></item></Kundendaten>")
    End Sub

    Private Function Rows(ByVal dgv As DataGridView) As String()
        ' Each row becomes label|code|values, and the grid's empty new row is skipped.
        Return dgv.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(
            Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToArray()
    End Function

    <Fact>
    Public Sub Start_TakesTheLanguageFromTheRegistry_AndLabelsTheWindow()
        INI.Schreiben("System", "LANG", "", strDir + "RFIDDatenstruktur.ini")
        ' A new instance makes Form_Load run again with the emptied setting.
        MemoryMotorDS2.My.MyProject.Forms.Form1 = Nothing
        Form.Show()
        ' Starting with no language stored must fall back to German and store Bezeichnung.
        Assert.Equal("Bezeichnung", LeseIni("LANG"))
        Assert.Equal({"MemoryMotor2.0", "English", "Datei öffnen", "Hersteller", "Polvariante", "Kürzel"},
                     {Form.Text, Form.LangToolStripMenuItem1.Text, Form.Button1.Text, Form.TabControl1.TabPages(0).Text, Form.TabControl1.TabPages(1).Text, Form.DataGridViewTextBoxColumn6.HeaderText})
    End Sub

    <Fact>
    Public Sub LanguageSwitch_RelabelsMenuButtonsTabsAndHeaders()
        ' The constructor has just stored Bezeichnung, so one click switches to English.
        Form.LangToolStripMenuItem1.PerformClick()
        Assert.Equal("Description", LeseIni("LANG"))
        Assert.Equal({"Deutsch", "Change version", "Close", "Manufacturer", "System", "Label", "Initials", "Remark"},
                     {Form.LangToolStripMenuItem1.Text, Form.VersionswechselToolStripMenuItem.Text, Form.Button4.Text, Form.TabControl1.TabPages(0).Text,
                      Form.TabControl1.TabPages(5).Text, Form.Column1.HeaderText, Form.DataGridViewTextBoxColumn9.HeaderText, Form.DataGridViewTextBoxColumn17.HeaderText})
    End Sub

    <Fact>
    Public Sub VersionSwitch_TogglesTheAdminTitle()
        ' Set directly so the toggle starts from a known title.
        Form.Text = "MemoryMotor2.0"
        Form.VersionswechselToolStripMenuItem.PerformClick()
        Assert.Equal("MemoryMotor2.0 Adminversion", Form.Text)
        Form.VersionswechselToolStripMenuItem.PerformClick()
        Assert.Equal("MemoryMotor2.0", Form.Text)
    End Sub

    <Fact>
    Public Sub OpenXml_PutsRowsInTheGridOfTheirUsage_AndAddsMissingRows()
        Form.Oeffnen(strDir + "open.xml")
        Assert.Equal({"Ident-Nr.|IDNR|4711"}, Rows(Form.DataGridView6))
        Assert.Equal({"Polvariante|POLVAR|4|B|400|50"}, Rows(Form.DataGridView1))
        ' Codes the file leaves out, ANLAGE, KKS and ORT, are added with empty values.
        Assert.Equal({"Kunde|KUNDE|Stadtwerke", "Anlage|ANLAGE|", "KKS-Nr.|KKS|", "Ort|ORT|"}, Rows(Form.DataGridView2))
        ' A new WART2 row is added after WART1, holding today's date.
        Assert.Equal({"Wartung 1|WART1|ZW|12.03.2020|Lager", "Wartung 2|WART2||" & strToday & "|"}, Rows(Form.DataGridView3))
        Assert.Equal({"Umbau 2|UMBAU2||01.02.2021|", "Umbau 3|UMBAU3||" & strToday & "|"}, Rows(Form.DataGridView4))
        Assert.Equal({"Länge der Datenstruktur|DSLANG|0100"}, Rows(Form.DataGridView5))
        ' The length is worked out from the rows and differs from the 0100 stored in DSLANG.
        Assert.Equal(101, DSLang)
        Assert.Equal(101, Form.ProgressBar1.Value)
    End Sub

    <Fact>
    Public Sub OpenXml_KeepsLongValues_AndDropsOnlyWholeCustomerCodes()
        Dim strIni As String = strDir + "RFIDDatenstruktur.ini"
        ' The ini is changed below and restored byte for byte in Finally, so the other tests see
        ' it unchanged.
        Dim bytesIni() As Byte = File.ReadAllBytes(strIni)
        Dim strLong As New String("A"c, 300)
        Try
            ' A customer code 4 that stands inside the listed code 40.
            INI.Schreiben("Kundensaetze", "KSs", "4 40 41 42 43", strIni)
            INI.Schreiben("StrukturKodier", "KDNR", "4", strIni)
            INI.Schreiben("Verwendung", "4", "Kunde", strIni)
            File.WriteAllText(strDir + "kdnr.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><Kundendaten><item><KDNR>7</KDNR>" &
                "<KUNDE>" & strLong & "</KUNDE></item></Kundendaten>")
            Form.Oeffnen(strDir + "kdnr.xml")
            ' The KDNR row has no label, and the 300-character customer name is kept whole.
            Assert.Equal({"|KDNR|7", "Kunde|KUNDE|" & strLong, "Anlage|ANLAGE|", "KKS-Nr.|KKS|", "Ort|ORT|"}, Rows(Form.DataGridView2))
            ' No DSLANG row, since the file has none.
            Assert.Empty(Rows(Form.DataGridView5))
            Assert.Equal(6 + 4 + 303, DSLang)
        Finally
            File.WriteAllBytes(strIni, bytesIni)
        End Try
    End Sub

    <Fact>
    Public Sub WriteString_IsTheReverseOfOpening()
        Form.Oeffnen(strDir + "open.xml")
        ' The rows come out in the order of the grids, and trailing empty parts are dropped, as in
        ' "UMBAU2=¶01.02.2021".
        Assert.Equal(String.Join(ChrW(StrSeperator), {"IDNR=4711", "POLVAR=4/B/400/50", "KUNDE=Stadtwerke", "ANLAGE=", "KKS=", "ORT=",
            "WART1=ZW¶12.03.2020¶Lager", "WART2=¶" & strToday, "UMBAU2=¶01.02.2021", "UMBAU3=¶" & strToday, "DSLANG=0100"}), Form.DSString())
    End Sub

    <Fact>
    Public Sub ReadTag_ShowsTheTagsFieldsInTheGrids()
        ' The form opens the greatest file name in READED, so only this read must leave a file
        ' there.
        If Directory.Exists(strDir + "READED") Then Directory.Delete(strDir + "READED", True)
        ' Identifier 9 9 9 0 0 0 0 0, then a DS2.0 record of 13 bytes: IDNR=4711.
        File.WriteAllBytes(strDir + "tag2.bin", Text.Encoding.GetEncoding(28591).GetBytes(
            (ChrW(9) & ChrW(9) & ChrW(9)).PadRight(8, ChrW(0)) & (ChrW(30) & ChrW(0) & ChrW(0) & ChrW(1) & ChrW(3) & ChrW(30) & ChrW(10) & "=4711" & ChrW(30)).PadRight(2000, ChrW(0))))
        ' RFID.exe is started by the form and inherits this variable, which points it at the tag
        ' file.
        Environment.SetEnvironmentVariable("IIDDRV_TAG", strDir + "tag2.bin")
        Form.Button2.PerformClick()
        Assert.Equal({"Ident-Nr.|IDNR|4711"}, Rows(Form.DataGridView6))
        ' The 13-byte record shows up as the length 0013.
        Assert.Equal({"Länge der Datenstruktur|DSLANG|0013"}, Rows(Form.DataGridView5))
    End Sub
End Class
