Imports System.IO
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Runs RFID.exe as its users do, with the pen driver stand-in and a tag file of its own.
''' </summary>
Public Class RfidTests
    Private ReadOnly strDir As String = Path.GetDirectoryName(GetType(RfidTests).Assembly.Location) + Path.DirectorySeparatorChar
    Private ReadOnly strTag As String = strDir + "tag.bin"
    ''' <summary>
    ''' Latin-1 maps each byte 0–255 to the char with the same value, so raw tag bytes can be built
    ''' and compared as strings.
    ''' </summary>
    Private Shared ReadOnly Latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
    ''' <summary>
    ''' Separates the fields in tag memory.
    ''' </summary>
    Private Const D As Char = ChrW(30) 'DELIMITER of RFIDDatenstruktur.ini

    Public Sub New()
        ' Emptied so that the single-file checks only count files made by this test.
        For Each strFolder As String In {"READED", "ERRORS"}
            If Directory.Exists(strDir + strFolder) Then Directory.Delete(strDir + strFolder, True)
        Next
        ' A blank tag with the identifier 1 2 3 4 5 6 7 8, so its tag ID is &H010203 = 66051.
        Tag("")
    End Sub

    Private Sub Tag(ByVal strMemory As String)
        ' 8 identifier bytes come first, then 2000 memory bytes padded with zeros.
        File.WriteAllBytes(strTag, Latin1.GetBytes(ChrW(1) & ChrW(2) & ChrW(3) & ChrW(4) & ChrW(5) & ChrW(6) & ChrW(7) & ChrW(8) & strMemory.PadRight(2000, ChrW(0))))
    End Sub

    Private Function Memory() As String
        ' Skips the 8 identifier bytes and returns the 2000 memory bytes.
        Return Latin1.GetString(File.ReadAllBytes(strTag), 8, 2000)
    End Function

    Private Sub Xml(ByVal strItems As String)
        File.WriteAllText(strDir + "in.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><Kundendaten><item>" & strItems & "</item></Kundendaten>")
    End Sub

    Private Function Run(ByVal strArgs As String) As String()
        Dim info As New ProcessStartInfo(strDir + "RFID.exe", strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("IIDDRV_TAG") = strTag
        Using p As Process = Process.Start(info)
            ' RFID.exe prints an answer line and then the exit code line, "0" or "1".
            Dim lines() As String = p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            p.WaitForExit()
            Return lines
        End Using
    End Function

    Private Function Readed(ByVal strEnding As String) As String()
        ' Exactly one file must exist, the one written by this run.
        Dim strFile As String = Assert.Single(Directory.GetFiles(strDir + "READED"))
        Assert.EndsWith(strEnding, strFile)
        ' Each element becomes code=value, in file order.
        Return XDocument.Load(strFile).Root.Element("item").Elements().Select(Function(e) e.Name.LocalName & "=" & e.Value).ToArray()
    End Function

    <Fact>
    Public Sub Write_PutsTheFieldsInDS2Layout_WithLengthDigits()
        Xml("<DSLANG>0999</DSLANG><IDNR>4711</IDNR><WART1>ZW¶12.03.2020</WART1>")
        ' TRUE writes the XML to the tag, and the answer is the tag ID and 0.
        Assert.Equal({"66051", "0"}, Run("in.xml TRUE"))
        ' Delimiter, the length 29 as the digit values 0 0 2 9, delimiter, then code=value and a
        ' delimiter for each field; DSLANG is recomputed, not written.
        Assert.Equal(D & ChrW(0) & ChrW(0) & ChrW(2) & ChrW(9) & D & ChrW(10) & "=4711" & D & ChrW(101) & "=ZW¶12.03.2020" & D & ChrW(0), Memory().Substring(0, 30))
    End Sub

    <Fact>
    Public Sub Write_WithAnExpectedID_WritesOnlyThatTag()
        Xml("<IDNR>4711</IDNR>")
        ' An expected ID of 999 does not match 66051, so nothing is written, one error file is
        ' left, and the memory stays all zeros.
        Assert.Equal({"Der PEN wurde nicht beschrieben! Falscher TAG!", "1"}, Run("in.xml TRUE 999"))
        Assert.Single(Directory.GetFiles(strDir + "ERRORS"))
        Assert.Equal(New String(ChrW(0), 2000), Memory())
        Assert.Equal({"66051", "0"}, Run("in.xml TRUE 66051"))
        ' With the matching ID the write goes ahead and memory starts with the delimiter.
        Assert.Equal(D, Memory()(0))
    End Sub

    <Fact>
    Public Sub Read_DecodesADS2Tag_WrittenAndReadInChunks()
        ' 801 bytes: written in two chunks of 400 and 408, read in two of 408.
        Dim fields() As String = {"IDNR=4711", "LFDNR=0815",
            "KUNDE=" & String.Concat(Enumerable.Range(0, 250).Select(Function(i) ChrW(65 + i Mod 26))),
            "ANLAGE=" & String.Concat(Enumerable.Range(0, 250).Select(Function(i) ChrW(48 + i Mod 10))),
            "ORT=" & String.Concat(Enumerable.Range(0, 250).Select(Function(i) ChrW(97 + i Mod 26))),
            "WART1=ZW¶12.03.2020¶Lager"}
        ' Each field becomes <CODE>value</CODE>, and the values themselves contain no "=".
        Xml(String.Concat(fields.Select(Function(f) "<" & f.Replace("=", ">") & "</" & f.Split("="c)(0) & ">")))
        ' Writes first, so the read below finds this data on the tag.
        Run("in.xml TRUE")
        Assert.Equal({"66051", "0"}, Run("in.xml FALSE"))
        ' DSLANG comes first, then the fields as written; the file name carries the identifier,
        ' IDNR and LFDNR.
        Assert.Equal({"DSLANG=0801"}.Concat(fields), Readed("_12345678_4711_0815_Readed.xml"))
    End Sub

    <Fact>
    Public Sub Read_DecodesADS12Tag_ByTheWidthsOfTheIni()
        ' A DS1.2 tag holds fixed-width fields with no delimiters, padded with spaces.
        Tag(" DS1.2" & "4711".PadRight(10) & "0815".PadRight(6) & "Stadtwerke".PadRight(20) & "ZW" & "20100315" & "Lager".PadRight(12))
        ' With only FALSE given, no XML file is needed and the tag is read.
        Assert.Equal({"66051", "0"}, Run("FALSE"))
        ' Padding is trimmed and the date stays in its stored form, 20100315.
        Assert.Equal({"DSLANG=0064", "DSVER=DS1.2", "IDNR=4711", "LFDNR=0815", "KUNDE=Stadtwerke", "WART1=ZW¶20100315¶Lager"},
                     Readed("_12345678_4711_0815_Readed.xml"))
    End Sub

    <Theory>
    <InlineData("", "", "RFID.exe kann nur mit bis zu drei Argumenten gerufen werden!")>
    <InlineData("fehlt.xml TRUE", "", "fehlt.xml wurde nicht gefunden!")>
    <InlineData("FALSE", Nothing, "PEN-Fehler: 36 Der TAG hat keine gültige ID!")>
    <InlineData("FALSE", "", "Die DS Version ist nicht bekannt!")>
    <InlineData("FALSE", "  1.10", "Der PEN konnte nicht gelesen werden! Falscher Datensatz!")>
    Public Sub Errors_AnswerOne_AndLeaveAnErrorFile(ByVal strArgs As String, ByVal strMemory As String, ByVal strMessage As String)
        ' Nothing: no tag in the field. "  1.10": a version the reader accepts but has no decoder for.
        If strMemory Is Nothing Then File.Delete(strTag) Else Tag(strMemory)
        ' Every error gives the message and then "1", and leaves one file in ERRORS.
        Dim lines() As String = Run(strArgs)
        Assert.Equal(2, lines.Length)
        Assert.EndsWith(strMessage, lines(0))
        Assert.Equal("1", lines(1))
        Assert.Single(Directory.GetFiles(strDir + "ERRORS"))
    End Sub
End Class
