' Drives an RFID reader pen through a native driver DLL, either writing a data record from an XML
' file onto a tag or reading a tag's record back into an XML file. Main checks the arguments and
' the INI file. StartPen then opens a port, and TagID reads the tag's 8-byte identifier. After
' that, either SchreibenDS (through GenerateDS) or DecoderDS (through LesenDS) followed by XML_Gen
' does the work. All steps share module-level state: the status MSS_Result, the identifier bytes,
' the delimiter byte from the INI file and the tag_ALL buffer, while any exception ends in
' Error_XML and the Finally block of Main reports the outcome.
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml

Module Module1

#Region "Dll Entry Points"
    ''' <summary>
    ''' Callers treat a returned 0 as success and any other value as an error code; StartPen calls
    ''' the set functions before c_initialize and c_read_reader_id.
    ''' </summary>
    Public Declare Function c_set_port_type Lib "iiddrv_20.dll" (ByVal porttype As Byte, ByVal lpszPortName As String) As Byte
    '	BYTE FUNCTION c_set_system_mask(NumericMask) returns(ierr);
    Public Declare Function c_set_system_mask Lib "iiddrv_20.dll" (ByVal mask As Integer) As Byte
    '	BYTE FUNCTION c_set_interface_type(NumericInterface) returns(ierr);
    Public Declare Function c_set_interface_type Lib "iiddrv_20.dll" (ByVal frequency As Integer) As Byte
    '	BYTE FUNCTION C_Set_Timeout(LONG newtimeout) returns(ierr);
    <DllImport("iiddrv_20.dll", EntryPoint:="c_set_timeout")> _
    Public Function C_Set_Timeout(ByVal newtimeout As Integer) As Byte
    End Function
    '	BYTE FUNCTION c_initialize() returns(ierr);
    Public Declare Function c_initialize Lib "iiddrv_20.dll" () As Byte
    '	LONG FUNCTION c_get_handle() returns(ComMineHandle);
    Public Declare Function c_get_handle Lib "iiddrv_20.dll" () As Integer
    '	LONG FUNCTION c_get_port_state(LONG ActualPort) returns(ierr);
    Public Declare Function c_get_port_state Lib "iiddrv_20.dll" (ByVal ActualPort As Integer) As Integer
    '	BYTE FUNCTION c_identify(BYTE *pByte) returns(ierr);
    Public Declare Function c_identify Lib "iiddrv_20.dll" (ByVal pByte() As Byte) As Byte
    '    BYTE FUNCTION c_read_reader_id(LONG *reader_id, BYTE *Data) returns(ierr);
    Public Declare Function c_read_reader_id Lib "iiddrv_20.dll" (ByRef reader_id As Integer, ByVal Data() As Byte) As Byte
    '	BYTE FUNCTION C_Readbytes(BYTE *bIdentifier, LONG from, LONG length, BYTE *Data) returns(ierr);
    <DllImport("iiddrv_20.dll", EntryPoint:="c_readbytes", SetLastError:=True)> _
    Public Function C_Readbytes(ByVal bIdentifier As Byte(), ByVal from As Integer, ByVal length As Integer, ByVal Data As Byte()) As Byte
    End Function
    '	BYTE FUNCTION C_Writebytes(BYTE *bIdentifier, LONG from, LONG length, BYTE *Data, BYTE locked) returns(ierr);
    <DllImport("iiddrv_20.dll", EntryPoint:="c_writebytes")> _
    Public Function C_Writebytes(ByVal bIdentifier As Byte(), ByVal from As Integer, ByVal length As Integer, ByVal Data As Byte(), ByVal locked As Byte) As Byte
    End Function
    '	BYTE FUNCTION c_terminate() returns(ierr);
    Public Declare Function c_terminate Lib "iiddrv_20.dll" () As Byte
#End Region

#Region "INI"
    ''' <summary>
    ''' Wrappers for the kernel32 profile functions. Lesen returns the number of characters copied
    ''' into Result, which is 0 for a missing key with an empty default; GenerateDS relies on that
    ''' 0. Main prefixes the INI name with the program folder before the first call, since a bare
    ''' file name is looked up in the Windows directory.
    ''' </summary>
    Public Class INI
        ' Deklarationen, um mit ini-Dateien zu arbeiten
        ' Lesen einer Variable aus der ini-Datei
        <DllImport("kernel32", EntryPoint:="GetPrivateProfileString")> _
        Public Shared Function Lesen(ByVal Sektion As String, ByVal Key As String, _
                                     ByVal StandartVal As String, ByVal Result As StringBuilder, _
                                     ByVal Size As Integer, ByVal Dateiname As String) As Integer
        End Function
        ' Schreiben einer Variable in die ini-Datei
        <DllImport("kernel32", EntryPoint:="WritePrivateProfileString")> _
        Public Shared Function Schreiben(ByVal Sektion As String, ByVal Key As String, _
                                         ByVal Value As String, ByVal Dateiname As String) As Integer
        End Function
    End Class
#End Region


#Region "Variablen"
    Private Const SystemMask_iIDG As Byte = &H8
    ''' <summary>
    ''' Passed to c_set_interface_type; per the trailing comment this selects 13.56 MHz.
    ''' </summary>
    Private Const Frequenz As UShort = 1356  '125 kHz oder 13.56 MHz
    ''' <summary>
    ''' Largest record length LesenDS accepts; tag_ALL uses it as its upper bound and so holds
    ''' tag_length + 1 bytes.
    ''' </summary>
    Const tag_length As UShort = 2000      'tag size =2kb
    Const WUSeperator As Byte = &HB6      'Standardseparator für WUtool
    Private PortType As Byte      '1=USB 4=RS232-USB Adapter
    Private PortName As String   'COM1
    Private ActualPort As Integer
    Private Driver As Boolean    'Driver = True kernel driver , false iIDLIN
    ''' <summary>
    ''' Set by LesenDS to DS2.0 or to DS plus the legacy version text; DecoderDS chooses its layout
    ''' from it.
    ''' </summary>
    Private DS_Version As String        'Current DS-Version
    Private DataArray() As Byte      'Array für TAG-Lesefehler
    ''' <summary>
    ''' Shared status, 0 meaning success, from the last driver call or step; Main's Finally block
    ''' derives the console output and exit code from it.
    ''' </summary>
    Private MSS_Result As Short
    ''' <summary>
    ''' Filled by TagID; every read and write addresses the tag through it, and XML_Gen puts its
    ''' bytes into the file name.
    ''' </summary>
    Private Identifier(7) As Byte
    ''' <summary>
    ''' Built from the first three identifier bytes; compared with the expected ID from the command
    ''' line and used as the exit code.
    ''' </summary>
    Private intTagID As Integer = 0
    ''' <summary>
    ''' Relative until Main prefixes the program folder.
    ''' </summary>
    Private strPath_INI As String = "RFIDDatenstruktur.ini"
    Private strPath_EXE As String = ""

    Private timeout As UShort = 250
    ''' <summary>
    ''' Loaded from System/DELIMITER, whose text must convert to a number from 0 to 255.
    ''' </summary>
    Private byteDelim As Byte

    ''' <summary>
    ''' Record image: GenerateDS builds it for writing, and the chunk reads in LesenDS fill it for
    ''' decoding.
    ''' </summary>
    Private tag_ALL(tag_length) As Byte

#End Region

#Region "TagID"
    ''' <summary>
    ''' Polls c_identify up to 11 times, retrying only on &amp;H24 and stopping on success or any
    ''' other code, and returns the last code. On success it copies idbuffer(1..8) into Identifier
    ''' and folds Identifier(0..2) big-endian into intTagID, e.g. bytes 01 02 03 give 65536 + 512 +
    ''' 3 = 66051.
    ''' </summary>
    Public Function TagID() As Byte
        Dim idbuffer(8) As Byte
        Dim intTry As Byte
        Dim intCount As Integer
        Dim txtID As String = ""

        C_Set_Timeout(1000)
        For intTry = 0 To 10
            MSS_Result = c_identify(idbuffer)
            If MSS_Result = 0 Then
                For intCount = 0 To 7
                    Identifier(intCount) = idbuffer(intCount + 1)
                    If intCount < 3 Then
                        intTagID = intTagID * &H100 + Identifier(intCount)
                    Else
                        txtID = txtID & CStr(Identifier(intCount))
                    End If
                Next
                Exit For
            ElseIf MSS_Result = &H24 Then
            Else
                Exit For
            End If
        Next
        Return CByte(MSS_Result)
    End Function
#End Region

#Region "Datensätze"
    ''' <summary>
    ''' Appends one field to tag_ALL and returns the index of the last byte written. The Static
    ''' index survives between calls: the first call puts delimiters at 0 and 5, leaving 1..4 for
    ''' the length digits. A name without a StrukturKodier entry writes nothing and returns the
    ''' index unchanged. Example: a first field with code 12 and value AB fills 6..10 with 12, '=',
    ''' 65, 66, delimiter and returns 10.
    ''' </summary>
    Public Function GenerateDS(ByVal strBez As String, ByVal strWert As String) As UShort
        Dim intCounter As UShort = 0
        Static index As UShort
        If index = 0 Then
            tag_ALL(0) = byteDelim
            tag_ALL(5) = byteDelim
            index = 5
        End If

        Dim RetVal As New StringBuilder(50)
        If 0 <> INI.Lesen("StrukturKodier", strBez, "", RetVal, RetVal.Capacity, strPath_INI) Then
            index += 1
            ' The INI text is converted to one byte, so it must be a number from 0 to 255.
            tag_ALL(index) = RetVal.ToString
            RetVal = Nothing
            index += 1
            tag_ALL(index) = Asc("=")
            For intCounter = 1 To Len(strWert)
                index += 1
                ' Each character code must fit a byte, and a record past index 2000 throws.
                tag_ALL(index) = AscW(Mid(strWert, intCounter, 1))
            Next
            index += 1
            tag_ALL(index) = byteDelim
        End If
        Return index
    End Function


    ''' <summary>
    ''' Rounds up to a multiple of 8 and caps at 512, e.g. 13 gives 16, 367 gives 368, 600 gives
    ''' 512.
    ''' </summary>
    Public Function Teil(ByVal intLen As UShort) As UShort
        Dim intResult As UShort
        intResult = CInt(Math.Ceiling(intLen / 8))
        intResult = intResult * 8
        intResult = Math.Min(intResult, 512)
        Return intResult
    End Function

    ''' <summary>
    ''' Reads the header to find version and length, then reads the record into tag_ALL in chunks
    ''' and returns the length. A failed header read sets MSS_Result to 1, and a length above
    ''' tag_length sets it to 2; both return 0. A failed chunk ends the loop but the length is still
    ''' returned, so callers must check MSS_Result.
    ''' </summary>
    Public Function LesenDS() As Short
        Dim lastchunk As Byte, readchunks As Byte
        Dim strDSLANG As String = ""
        Dim intSTARTPOS As UShort
        Dim intReadLen As UShort = 0
        Dim TeilByteArray() As Byte
        Dim intVersion As UShort
        Dim readvar As UShort
        Dim intCount As UShort

        ' Because Data(0) is skipped data, record bytes 0..5 land here in tag_ALL(1..6), one
        ' position further in than GenerateDS wrote them.
        MSS_Result = C_Readbytes(Identifier, 0, 6, tag_ALL)
        If MSS_Result <> 0 Then
            MSS_Result = 1
            Return 0
        End If

        Dim RetVal As New StringBuilder(50)
        INI.Lesen("System", "DELIMITER", "", RetVal, RetVal.Capacity, strPath_INI)
        byteDelim = RetVal.ToString
        ' Delimiters at record bytes 0 and 5 mark DS2.0, whose bytes 1..4 hold digit values, e.g.
        ' 0, 1, 2, 3 concatenate to 0123, read as 123.
        If tag_ALL(1) = byteDelim And tag_ALL(6) = byteDelim Then
            DS_Version = "DS2.0"
            For intCount = 2 To 5
                strDSLANG = strDSLANG & tag_ALL(intCount)
            Next
        Else
            ' Otherwise record bytes 1..5 are version text; any text containing 1.2 counts as 1.2,
            ' and only four versions pass, the fourth miss throwing.
            For intCount = 2 To 6
                strDSLANG = strDSLANG & Chr(tag_ALL(intCount))
            Next
            strDSLANG = Trim(strDSLANG)
            If InStr(strDSLANG, "1.2") > 0 Then strDSLANG = "1.2"

            For intVersion = 1 To 4
                If strDSLANG = Choose(intVersion, "1.09", "1.10", "1.11", "1.2") Then
                    Exit For
                ElseIf intVersion = 4 Then
                    Throw New System.IO.IOException("Die DS Version ist nicht bekannt!")
                End If
            Next
            DS_Version = "DS" & strDSLANG
            ' Legacy records carry no length, so it comes from the version's INI section; an empty
            ' value makes CInt below throw.
            INI.Lesen(DS_Version, "DSLANG", "", RetVal, RetVal.Capacity, strPath_INI)
            strDSLANG = RetVal.ToString
            RetVal = Nothing
        End If

        intReadLen = CInt(strDSLANG)
        If intReadLen > tag_length Then
            MSS_Result = 2
            Return 0
        End If
        ' lastchunk counts chunks of at most 512 bytes, each sized by Teil from an even share.
        ' Example 1100: 1099 \ 512 + 1 = 3, share 367 becomes 368, chunks start at 0, 368 and 736,
        ' and the last reads Teil(364) = 368.
        lastchunk = ((intReadLen - 1) \ 512) + 1
        readvar = CInt(Math.Ceiling(intReadLen / lastchunk))
        readvar = Teil(readvar)
        intSTARTPOS = 0
        ' One extra element for the leading byte the copy skips.
        ReDim TeilByteArray(readvar)

        For readchunks = 1 To lastchunk
            If readchunks = lastchunk Then
                readvar = intReadLen - intSTARTPOS
                readvar = Teil(readvar)
                ReDim TeilByteArray(readvar)
            End If
            Call C_Set_Timeout(4999)
            MSS_Result = C_Readbytes(Identifier, intSTARTPOS, readvar, TeilByteArray)
            If MSS_Result <> 0 Then Exit For
            ' Dropping Data(0) puts each chunk at its own offset, so afterwards record byte k sits
            ' at tag_ALL(k), unlike after the header read.
            Array.Copy(TeilByteArray, 1, tag_ALL, intSTARTPOS, readvar)
            intSTARTPOS = intSTARTPOS + readvar
        Next
        c_terminate()
        Return CShort(intReadLen)
    End Function
    '                    Zuweisung von der xml-Datei
    Public Sub SchreibenDS(ByVal xmlPath As String)
        ' Builds the record from the XML file and writes it in chunks, leaving any driver error in
        ' MSS_Result for Main. Each element name other than DSLANG becomes the pending field, and
        ' the next text node sends it to GenerateDS; an element with no text is replaced by the
        ' next name. intDSLANG ends as last index plus one, the record length.
        Dim intDSLANG As UShort, strDSLANG As String = ""
        Dim intSTARTPOS As UShort
        Dim intReadLen As UShort
        Dim lastchunk As SByte
        Dim readvar As UShort
        Dim TeilByteArray() As Byte

        Dim RetVal As New StringBuilder(50)
        INI.Lesen("System", "DELIMITER", "", RetVal, RetVal.Capacity, strPath_INI)
        ' Must be loaded before GenerateDS writes delimiters.
        byteDelim = RetVal.ToString

        ' With no resolver the reader does not fetch external resources.
        Dim reader As XmlReader = New XmlTextReader(xmlPath) With {.XmlResolver = Nothing}
        With reader
            While .Read
                Select Case .NodeType
                Case XmlNodeType.Element
                    If .Name <> "DSLANG" Then
                        strDSLANG = .Name
                    End If
                Case XmlNodeType.Text
                    If strDSLANG <> "" Then
                        intDSLANG = GenerateDS(strDSLANG, .Value) + 1
                        strDSLANG = ""
                    End If
                End Select
            End While
            .Close()
        End With

        'Die ersten vier Ziffern im Array überschreiben 
        strDSLANG = intDSLANG.ToString("0000")
        ' CByte of a digit character gives its value, so length 11 is stored as 0, 0, 1, 1, which
        ' LesenDS concatenates back to 0011.
        For intCounter As SByte = 1 To 4
            tag_ALL(intCounter) = CByte(Mid(strDSLANG, intCounter, 1))
        Next
        'Datenlänge festlegen , lasten chunk errechnen und startpos festlegen
        intReadLen = intDSLANG
        lastchunk = ((intReadLen - 1) \ 512) + 1
        ' Same split as LesenDS, but the share is rounded to nearest, e.g. 1100 gives 367 and then
        ' 368; the buffer holds exactly readvar bytes since the write starts at Data(0).
        readvar = Math.Round(intReadLen / lastchunk)
        readvar = Teil(readvar)
        intSTARTPOS = 0
        ReDim TeilByteArray(readvar - 1)
        'Datenlänge lesen und durch lastchunk dividieren, um Seitenlimit des system einzuhalten
        'ebenfalls wird ein speicherkonflikt desselben gelchzeitigen schreibens verhindert
        For intCounter As SByte = 1 To lastchunk
            If intCounter = lastchunk Then
                readvar = intReadLen - intSTARTPOS
                readvar = Teil(readvar)
                ReDim TeilByteArray(readvar - 1)
            End If
            ' The last chunk is rounded up to a multiple of 8, so it also writes the bytes of
            ' tag_ALL just past the record.
            Array.Copy(tag_ALL, intSTARTPOS, TeilByteArray, 0, readvar)
            Call C_Set_Timeout(4999)
            MSS_Result = C_Writebytes(Identifier, intSTARTPOS, readvar, TeilByteArray, 0)
            If MSS_Result <> 0 Then
                Exit For
            End If
            intSTARTPOS = intSTARTPOS + readvar
        Next
    End Sub

    ''' <summary>
    ''' Reads the record via LesenDS and turns it into name=value entries separated by the
    ''' delimiter. If the read failed but returned a length of 6 or more, decoding continues and
    ''' Main rejects the result through MSS_Result.
    ''' </summary>
    Public Function DecoderDS() As String
        Dim intDSLANG As UShort
        Dim intStartPos As UShort
        Dim intPos As UShort
        Dim strKodier As String = ""
        Dim strChunk As String = ""
        Dim delimFlag As Boolean

        intDSLANG = LesenDS()
        If MSS_Result <> 0 And intDSLANG < 6 Then
            Return ""
        End If
        Select Case DS_Version              'DS-Version hat Priorität vor DECVersion
            'Zuweisung von Decoderanweisungen 
            Case "DS2.0"
                ' Record bytes 1..4 appear as their digit values, so length 123 yields
                ' DSLANG=0123.
                strChunk = "DSLANG="
                For intDigit As UShort = 1 To 4
                    strChunk = strChunk & tag_ALL(intDigit)
                Next
                ' After each delimiter, bytes are replaced by their StrukturDekodier name, looked
                ' up by decimal text, until '=' clears the flag. Other bytes pass through as
                ' characters. The loop reaches one byte past the closing delimiter; XML_Gen strips
                ' a zero there.
                For intPos = 5 To intDSLANG
                    If delimFlag Then
                        If tag_ALL(intPos) = Asc("=") Then
                            strChunk = strChunk & "="
                            delimFlag = False
                        Else
                            Dim RetVal As New StringBuilder(50)
                            INI.Lesen("StrukturDekodier", tag_ALL(intPos), "", RetVal, RetVal.Capacity, strPath_INI)
                            strChunk = strChunk & RetVal.ToString
                            RetVal = Nothing
                        End If
                    Else
                        If tag_ALL(intPos) = byteDelim Then delimFlag = True
                        strChunk = strChunk & Chr(tag_ALL(intPos))
                    End If
                Next
            Case "DS1.2"
                intStartPos = 0
                strChunk = Chr(byteDelim)
                strChunk = strChunk & "DSLANG="
                strChunk = strChunk & Format(intDSLANG, "0000")
                strChunk = strChunk & Chr(byteDelim)

                ' Each key 1 to 47 holds a field name followed by comma-separated widths, consumed
                ' in order from record byte 0. Names beginning WART join sub-fields with
                ' WUSeperator, others with two spaces; e.g. widths 3,2 over A, B, space, C, D give
                ' AB and CD joined.
                For intKey As Byte = 1 To 47
                    Dim RetVal As New StringBuilder(50)
                    INI.Lesen("DS1.2", CStr(intKey), "", RetVal, RetVal.Capacity, strPath_INI)
                    strKodier = RetVal.ToString
                    RetVal = Nothing
                    ' A missing key yields one empty element, so no width is read and, since 0 >
                    ' -1, a bare "=" entry is added, which XML_Gen skips.
                    Dim arrKodier() As String = strKodier.Split(",")
                    Dim strFeld As String = ""
                    For intTeil As Byte = 1 To arrKodier.Length - 1
                        strKodier = ""
                        For intPos = intStartPos To intStartPos + (CInt(arrKodier(intTeil)) - 1)
                            strKodier = strKodier & Chr(tag_ALL(intPos))
                        Next
                        ' After the For, intPos is one past the last byte read, which is where
                        ' the next sub-field starts. A width of 0 leaves the position unchanged.
                        intStartPos = intPos
                        If intTeil > 1 Then
                            strFeld = strFeld & IIf(Left(arrKodier(0), 4) = "WART", Chr(WUSeperator), "  ")
                        End If
                        strFeld = strFeld & Trim(strKodier)
                    Next intTeil
                    strFeld = Trim(strFeld)

                    ' A field is kept only if its text is longer than arrKodier.Length - 2, the
                    ' number of separators. With three widths, a result of two characters or fewer
                    ' is dropped; this drops WART fields whose sub-fields are all blank.
                    If strFeld.Length > arrKodier.Length - 2 Then
                        strChunk = strChunk & arrKodier(0)
                        strChunk = strChunk & "="
                        strChunk = strChunk & strFeld
                        strChunk = strChunk & Chr(byteDelim)
                    End If
                Next intKey
            Case Else
                ' An accepted version with no decoder here is a failed read, not an empty one.
                MSS_Result = 1
        End Select
        Return strChunk
    End Function

    ''' <summary>
    ''' Writes the entries under a Kundendaten root with one item element into READED under the
    ''' program folder. The file name joins the time to the second, the eight identifier bytes in
    ''' decimal and any IDNR and LFDNR values in order of appearance.
    ''' </summary>
    Public Sub XML_Gen(ByVal strDS As String)
        Dim xmlDoc As New XmlDocument
        Dim intCnt As UShort
        Dim xmlDecl As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As XmlElement = xmlDoc.CreateElement("Kundendaten")
        xmlDoc.InsertBefore(xmlDecl, xmlDoc.DocumentElement)
        xmlDoc.AppendChild(xmlRoot)
        Dim xmlItem As XmlElement = xmlDoc.CreateElement("item")
        xmlDoc.DocumentElement.PrependChild(xmlItem)

        ' DS1.2 text starts with a delimiter, so its first piece is empty and is skipped below
        ' like any piece without a name before '='.
        Dim strLIne() As String = Split(strDS, Chr(byteDelim))

        Dim strPath As String = strPath_EXE + "READED"
        If Not System.IO.Directory.Exists(strPath) Then
            System.IO.Directory.CreateDirectory(strPath)
        End If
        strPath = strPath + "\"
        strPath = strPath & Format(Now, "yyyyMMdd-HHmmss") & "_"

        For intCnt = 0 To 7
            strPath = strPath & Identifier(intCnt).ToString
        Next

        For Each str As String In strLIne
            intCnt = InStr(str, "=")
            If intCnt > 1 Then
                ' Removes trailing zero characters such as the byte the DS2.0 decoder reads past
                ' the closing delimiter.
                While Right(str, 1) = vbNullChar
                    str = Left(str, Len(str) - 1)
                End While
                ' The text before '=' must be a valid XML name, or CreateElement throws and Main's
                ' general handler reports it.
                Dim xmlElem As XmlElement = xmlDoc.CreateElement(Left(str, intCnt - 1))
                Dim xmlTxt As XmlText = xmlDoc.CreateTextNode(Mid(str, intCnt + 1))
                ' Split and Join replace characters not allowed in file names with underscores,
                ' e.g. 12/34 becomes 12_34.
                If xmlElem.Name = "IDNR" Or xmlElem.Name = "LFDNR" Then strPath = strPath & "_" & String.Join("_", xmlTxt.Value.Split(System.IO.Path.GetInvalidFileNameChars()))
                xmlItem.AppendChild(xmlElem)
                xmlElem.AppendChild(xmlTxt)
            End If
        Next
        strPath = strPath & "_Readed.xml"
        xmlDoc.Save(strPath)
    End Sub

    ''' <summary>
    ''' Writes a FEHLER document into ERRORS under the program folder, named by time to the second,
    ''' so two errors in one second share one file. RW picks Fehler_Tag_Schreiben or
    ''' Fehler_Tag_Lesen.
    ''' </summary>
    Public Sub Error_XML(ByVal EText As String, ByVal EMessage As String, ByVal RW As Boolean)
        ' Failures while building or saving are skipped, so the caller's Catch completes and
        ' Finally still reports.
        On Error Resume Next
        ' Every reported error ends the run as failed, also one thrown before the pen started.
        MSS_Result = 1

        Dim xmlDoc As New XmlDocument
        Dim xmlDecl As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim xmlRoot As XmlElement = xmlDoc.CreateElement("FEHLER")
        Dim strPath As String

        xmlDoc.InsertBefore(xmlDecl, xmlDoc.DocumentElement)
        xmlDoc.AppendChild(xmlRoot)
        Dim FehlerTag0 As String = "Fehler_Tag_" & IIf(RW, "Schreiben", "Lesen")
        Dim FehlerTag As XmlElement = xmlDoc.CreateElement(FehlerTag0)
        xmlDoc.DocumentElement.PrependChild(FehlerTag)

        Dim FehlerMessage As XmlElement = xmlDoc.CreateElement("Fehlermessage")
        Dim xmlText1 As XmlText = xmlDoc.CreateTextNode(EMessage)
        FehlerTag.AppendChild(FehlerMessage)
        FehlerMessage.AppendChild(xmlText1)

        Dim FehlerText As XmlElement = xmlDoc.CreateElement("Fehlertext")
        Dim xmlText2 As XmlText = xmlDoc.CreateTextNode(EText)
        FehlerTag.AppendChild(FehlerText)
        FehlerText.AppendChild(xmlText2)

        Dim XPort As XmlElement = xmlDoc.CreateElement("POTR_COM_Handle")
        ' Port type, port name and handle, separated by " ; ".
        FehlerTag0 = PortType & " ; "
        FehlerTag0 = FehlerTag0 & PortName & " ; "
        FehlerTag0 = FehlerTag0 & ActualPort
        Dim xmlText3 As XmlText = xmlDoc.CreateTextNode(FehlerTag0)
        FehlerTag.AppendChild(XPort)
        XPort.AppendChild(xmlText3)

        FehlerTag0 = Format(Now, "yyyyMMdd-HHmmss")
        FehlerTag0 = FehlerTag0 + "_Error.xml"
        strPath = strPath_EXE & "ERRORS"
        If Not System.IO.Directory.Exists(strPath) Then _
            System.IO.Directory.CreateDirectory(strPath)
        strPath = strPath + "\"
        strPath = strPath + FehlerTag0
        xmlDoc.Save(strPath)
    End Sub

#End Region

#Region "Start Pen"
    ''' <summary>
    ''' Configures the driver and looks for the reader. Returns 0 when c_read_reader_id succeeds,
    ''' &amp;H43 when a setup call fails, otherwise the last code. It tries the INI COM number, then
    ''' every listed serial port except COM1, saving the first working number to the INI file.
    ''' </summary>
    Public Function StartPen() As Byte
        Dim bKann As Boolean
        Dim pbyte(8) As Byte
        Dim lnghandle As Integer
        Dim intCnt As Integer
        Dim txtCOM As String
        Dim RetVal As StringBuilder

        Dim PortNames() As String = SerialPort.GetPortNames()
        bKann = False

        RetVal = New StringBuilder(16)
        INI.Lesen("System", "PORT", "", RetVal, RetVal.Capacity, strPath_INI)
        If RetVal Is Nothing Then Return &H63
        ' c_set_port_type counts as accepted only when it returns this same value.
        PortType = RetVal.ToString
        ' A nonzero status converts to True, so any setup error returns &H43.
        If c_set_interface_type(Frequenz) Then Return &H43
        If C_Set_Timeout(1000) Then Return &H43
        If c_set_system_mask(SystemMask_iIDG) Then Return &H43
        ' Ports durchsuchen . COM1 evtl. RS232 geht nicht ! s.Manual iIDG 15.03.2010 S.39

        INI.Lesen("System", "COM", "", RetVal, RetVal.Capacity, strPath_INI)
        ' An empty COM value makes CDbl throw, which Main's general handler reports.
        txtCOM = RetVal.ToString
        MSS_Result = 1
        ' MSS_Result starts at 1, so skipping this block or a refused port type leads into the
        ' scan.
        If CDbl(txtCOM) <> 0 Or PortType = 4 Then
            txtCOM = "COM" & txtCOM
            bKann = IIf(c_set_port_type(PortType, txtCOM) = PortType, True, False)
            If bKann = True Then MSS_Result = c_initialize()
            If MSS_Result = 0 Then MSS_Result = c_read_reader_id(lnghandle, pbyte)
        End If

        If MSS_Result <> 0 Then
            ' When a port is refused, MSS_Result keeps its earlier nonzero value, so the remaining
            ' steps skip that port.
            For intCnt = 0 To UBound(PortNames)
                txtCOM = PortNames(intCnt)
                If txtCOM = "COM1" Then Continue For
                bKann = IIf(c_set_port_type(PortType, txtCOM) = PortType, True, False)
                If bKann = True Then MSS_Result = c_initialize()
                If MSS_Result = 0 Then MSS_Result = c_read_reader_id(lnghandle, pbyte)
                If MSS_Result = 0 Then
                    ' Mid strips the COM prefix, so COM7 is stored as 7.
                    INI.Schreiben("System", "COM", Mid(txtCOM, 4), strPath_INI)
                    Exit For
                End If
            Next
        End If
        Return MSS_Result
    End Function
#End Region


    ''' <summary>
    ''' args(0) is the program path. FALSE alone reads; an XML file with TRUE or FALSE writes or
    ''' reads; an XML file, TRUE and a number writes only to the tag with that ID. Errors are
    ''' thrown, each Catch calls Error_XML, which sets MSS_Result to 1.
    ''' </summary>
    Sub Main()
        Dim strArgument As String
        Dim bSpeichern As Boolean
        Dim intErwart As Integer
        Dim strXMLFile As String
        Dim strLine As String

        intErwart = 0
        strXMLFile = ""
        bSpeichern = False
        Try
            strPath_EXE = My.Application.Info.DirectoryPath.ToString & "\"
            Dim args As String() = Environment.GetCommandLineArgs
            Select Case args.Length
                Case 2
                    strArgument = args(1)
                    If strArgument.ToUpper = "FALSE" Then
                        bSpeichern = False
                    Else
                        Throw New ArgumentException("RFID.exe wurde mit einem Argument aufgerufen. Dieses muss FALSE sein!")
                    End If
                Case 3
                    strXMLFile = args(1)
                    If Right(strXMLFile, 4) <> ".xml" Then
                        Throw New ArgumentException("Es ist keine .xml-Datei angegeben!")
                    End If
                    If args(2).ToUpper = "FALSE" Or args(2).ToUpper = "TRUE" Then
                        ' Relies on converting TRUE or FALSE, any case, to Boolean.
                        bSpeichern = args(2)
                    Else
                        Throw New ArgumentException("Das zweite Argument der RFID.exe kann nur TRUE oder FALSE sein!")
                    End If
                Case 4
                    strXMLFile = args(1)
                    If Right(strXMLFile, 4) <> ".xml" Then 
                        Throw New ArgumentException("Es ist keine .xml-Datei angegeben!") 
                    End If
                    If args(2).ToUpper <> "TRUE" Then 
                        Throw New ArgumentException("RFID.exe wurde mit drei Argumenten aufgerufen. Das zweite Argument muss TRUE sein!") 
                    End If
                    If IsNumeric(args(3)) Then 
                        intErwart = CInt(args(3))
                        bSpeichern = True
                    Else
                        Throw New ArgumentException("Das dritte Argument der RFID.exe muss ein Integer Wert sein!")
                    End If
                Case Else
                    Throw New ArgumentException("RFID.exe kann nur mit bis zu drei Argumenten gerufen werden!")
            End Select

            ' From here every profile call gets an absolute path.
            strPath_INI = strPath_EXE & strPath_INI
            If Not System.IO.File.Exists(strPath_INI) Then
                Throw New System.IO.FileNotFoundException("Die " & strPath_INI & " wurde nicht gefunden!")
            End If

            ' Only a drive-letter path such as C:\x.xml stays as given; others, including the
            ' empty name in read mode, are joined to the program folder.
            If Mid(strXMLFile, 2, 2) <> ":\" Then
                strXMLFile = strPath_EXE & strXMLFile
            End If
            If bSpeichern And Not System.IO.File.Exists(strXMLFile) Then
                Throw New System.IO.FileNotFoundException("Die " & strXMLFile & " wurde nicht gefunden!")
            End If

            MSS_Result = StartPen()
            If MSS_Result <> 0 Then
                Throw New System.IO.IOException("PEN-Fehler: " & CStr(MSS_Result) & " Der PEN konnte nicht initialisiert werden!")
            End If

            MSS_Result = TagID()
            If MSS_Result <> 0 Then
                Throw New System.IO.IOException("PEN-Fehler: " & CStr(MSS_Result) & " Der TAG hat keine gültige ID!")
            End If

            If bSpeichern Then
                ' An expected ID of 0, the default, skips the check; otherwise it must equal the
                ' three-byte value from TagID.
                If intErwart = intTagID Or intErwart = 0 Then
                    SchreibenDS(strXMLFile)
                    If MSS_Result <> 0 Then
                        Throw New System.IO.IOException("Der PEN konnte nicht beschrieben werden!")
                    End If
                Else
                    Throw New System.IO.IOException("Der PEN wurde nicht beschrieben! Falscher TAG!")
                End If
            Else
                ' A failed read or unknown layout leaves MSS_Result nonzero, so the exception
                ' below is thrown instead of calling XML_Gen.
                strLine = DecoderDS()

                If MSS_Result = 0 Then
                    XML_Gen(strLine)
                Else
                    Throw New System.IO.IOException("Der PEN konnte nicht gelesen werden! Falscher Datensatz!")
                End If
            End If

        Catch e1 As ArgumentException
            Console.WriteLine(e1.Message, e1.ToString)
            Error_XML(e1.ToString, e1.Message, bSpeichern)

        Catch e2 As System.IO.FileNotFoundException
            Console.WriteLine(e2.Message, e2.ToString)
            Error_XML(e2.ToString, e2.Message, bSpeichern)

        Catch e3 As System.IO.IOException
            Console.WriteLine(e3.Message, e3.ToString)
            Error_XML(e3.ToString, e3.Message, bSpeichern)

        Catch e4 As Exception
            Console.WriteLine("Unbekannter Fehler RFID.exe", e4.ToString)
            Error_XML(e4.ToString, e4.Message, bSpeichern)

        Finally
            c_terminate()
            ' Success prints the tag ID and 0, failure only 1; the exit code is the tag ID on
            ' success and 0 otherwise, so callers should read the last console line.
            If MSS_Result = 0 Then Console.WriteLine(intTagID)
            Console.WriteLine(IIf(MSS_Result = 0, "0", "1"))
            Console.Out.Flush()
            Console.Error.Flush()
            Environment.Exit(CInt(IIf(MSS_Result = 0, intTagID, 0)))
        End Try
    End Sub
End Module
