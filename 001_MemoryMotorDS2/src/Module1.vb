' Loads a customer data structure from XML into the main form's grids, and writes edited entries
' back to XML for an external RFID.exe to put on a tag. Every element name is resolved through
' RFIDDatenstruktur.ini beside the executable into a code, a label from the language section and a
' usage category that picks the grid. Lang picks that language section from the registry the first
' time, stores it as LANG and labels the form; XML_Auslesen reads the same LANG key. XML_Gen keeps
' the tag number printed by RFID.exe in the shared TagID, and XML_Auslesen leaves its length
' result in DSLang.
Imports System.Xml
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.FileIO

Module Module1
    '''<Konstanten>
    Public TagID As Integer = 0
    ''' <summary>
    ''' Splits Wartung and Umbau values into up to three grid cells; XML_Auslesen also puts it
    ''' before the current date when such a field is empty.
    ''' </summary>
    Public Const WUSeperator As Byte = 182 'Wartungstrennzeichen
    ''' <summary>
    ''' XML_Gen splits its input on this character, one name=value entry per part.
    ''' </summary>
    Public Const StrSeperator As Byte = 11 'Datenfeld für mehrzeilige Inhalte VerticalTab
    ''' <summary>
    ''' XML_Auslesen splits PolVar values on it into at most four cells.
    ''' </summary>
    Public Const PolVarSeperator As String = "/"
    Public Const DSTotal As UInt16 = 2048 'Datenstruktur max 2048 bytes
    ''' <summary>
    ''' Set by XML_Auslesen to the DSLANG entry's value plus one when that entry is present,
    ''' otherwise to the length estimate summed while reading.
    ''' </summary>
    Public DSLang As UInt16 = 0
    ''' <summary>
    ''' Filled by Lang from the LB1 and LB2 keys of the language section.
    ''' </summary>
    Public strLB1, strLB2 As String 'Listenanzeigen
    '''</Konstanten>

    'properties
    '------------------------------------
    ' LESEIni ---------------------------
    '------------------------------------
    Public Function LeseIni(ByVal arg As String) As String
        ' Looks the key up in the System section of the INI file beside the executable; a missing
        ' key or file gives "", and values are cut to fit the 50-character buffer.
        Dim strRes As New Text.StringBuilder(50)
        Dim strFil As String = My.Application.Info.DirectoryPath.ToString + "\RFIDDatenstruktur.ini"
        INI.Lesen("System", arg, "", strRes, strRes.Capacity, strFil)
        Return strRes.ToString()
    End Function

    '------------------------------------
    ' SCHREIBIni ------------------------
    '------------------------------------
    Public Sub SchreibIni(ByVal arg As String)
        Dim strFil As String = My.Application.Info.DirectoryPath.ToString + "\RFIDDatenstruktur.ini"
        ' arg is the value, which is always stored under the key KEY in the System section.
        INI.Schreiben("System", "KEY", arg, strFil)
    End Sub

    '------------------------------------
    ' Sprache einstellen-----------------
    '------------------------------------
    Public Sub Lang()
        Dim strRes As New Text.StringBuilder(50)
        Dim strFil As String = My.Application.Info.DirectoryPath.ToString + "\RFIDDatenstruktur.ini"
        Dim KeyRead As Microsoft.Win32.RegistryKey 'Systemsprache ermitteln
        Dim strSystemsprache As String
        ' The LANG value is itself the name of the INI section that holds all UI texts, so it is
        ' read first.
        strSystemsprache = LeseIni("LANG")
        If strSystemsprache = "" Then 'INI-Datei in Systemsprache erstellen
            '=========================================
            'Systemsprache suchen unter XP
            KeyRead = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Nls\Language")
            ' Runs only while LANG is empty; writing the choice back below means later runs skip
            ' the registry.
            strSystemsprache = KeyRead.GetValue("InstallLanguage")
            '=========================================
            strSystemsprache = CStr(IIf(strSystemsprache = "0407", "Bezeichnung", "Description")) 'default English
            INI.Schreiben("System", "LANG", strSystemsprache, strFil) 'INI-Datei
        End If

        With Form1
            ' One StringBuilder is reused and each call overwrites its contents; a missing key
            ' leaves the control text empty.
            INI.Lesen(strSystemsprache, "TSB0", "", strRes, strRes.Capacity, strFil) 'LANG
            .LangToolStripMenuItem1.Text = strRes.ToString()
            INI.Lesen(strSystemsprache, "TSB1", "", strRes, strRes.Capacity, strFil)
            .VersionswechselToolStripMenuItem.Text = strRes.ToString()

            INI.Lesen(strSystemsprache, "B1", "", strRes, strRes.Capacity, strFil)
            .Button1.Text = strRes.ToString()
            INI.Lesen(strSystemsprache, "B2", "", strRes, strRes.Capacity, strFil)
            .Button2.Text = strRes.ToString()
            INI.Lesen(strSystemsprache, "B3", "", strRes, strRes.Capacity, strFil)
            .Button3.Text = strRes.ToString()
            INI.Lesen(strSystemsprache, "B4", "", strRes, strRes.Capacity, strFil)
            .Button4.Text = strRes.ToString()

            INI.Lesen(strSystemsprache, "LB1", "", strRes, strRes.Capacity, strFil) 'Listenanzeige DS
            strLB1 = strRes.ToString()
            INI.Lesen(strSystemsprache, "LB2", "", strRes, strRes.Capacity, strFil) 'Listenanzeige Namen
            strLB2 = strRes.ToString()

            With .TabControl1
                INI.Lesen(strSystemsprache, "TP1", "", strRes, strRes.Capacity, strFil)
                ' TP1 to TP5 label pages 1 to 5, while TP6 labels the first page, index 0.
                .TabPages.Item(1).Text = strRes.ToString()
                INI.Lesen(strSystemsprache, "TP2", "", strRes, strRes.Capacity, strFil)
                .TabPages.Item(2).Text = strRes.ToString()
                INI.Lesen(strSystemsprache, "TP3", "", strRes, strRes.Capacity, strFil)
                .TabPages.Item(3).Text = strRes.ToString()
                INI.Lesen(strSystemsprache, "TP4", "", strRes, strRes.Capacity, strFil)
                .TabPages.Item(4).Text = strRes.ToString()
                INI.Lesen(strSystemsprache, "TP5", "", strRes, strRes.Capacity, strFil)
                .TabPages.Item(5).Text = strRes.ToString()
                INI.Lesen(strSystemsprache, "TP6", "", strRes, strRes.Capacity, strFil)
                .TabPages.Item(0).Text = strRes.ToString()
            End With

            ' One text serves the matching column in several grids, so a single INI key relabels
            ' all of them.
            INI.Lesen(strSystemsprache, "DGVC1", "", strRes, strRes.Capacity, strFil)
            .DataGridViewTextBoxColumn13.HeaderText = strRes.ToString()
            .Column1.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn1.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn4.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn7.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn10.HeaderText = strRes.ToString()
            INI.Lesen(strSystemsprache, "DGVC2", "", strRes, strRes.Capacity, strFil)
            .DataGridViewTextBoxColumn14.HeaderText = strRes.ToString()
            .Column2.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn2.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn5.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn8.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn11.HeaderText = strRes.ToString()
            INI.Lesen(strSystemsprache, "DGVC3", "", strRes, strRes.Capacity, strFil)
            .DataGridViewTextBoxColumn15.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn3.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn12.HeaderText = strRes.ToString()
            INI.Lesen(strSystemsprache, "DGVC31", "", strRes, strRes.Capacity, strFil)
            .Column3.HeaderText = strRes.ToString()
            INI.Lesen(strSystemsprache, "DGVC32", "", strRes, strRes.Capacity, strFil)
            .Column4.HeaderText = strRes.ToString()
            INI.Lesen(strSystemsprache, "DGVC33", "", strRes, strRes.Capacity, strFil)
            .Column5.HeaderText = strRes.ToString()
            INI.Lesen(strSystemsprache, "DGVC34", "", strRes, strRes.Capacity, strFil)
            .Column6.HeaderText = strRes.ToString()
            INI.Lesen(strSystemsprache, "DGVC4", "", strRes, strRes.Capacity, strFil)
            .DataGridViewTextBoxColumn6.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn9.HeaderText = strRes.ToString()
            INI.Lesen(strSystemsprache, "DGVC5", "", strRes, strRes.Capacity, strFil)
            .Column7.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn16.HeaderText = strRes.ToString()
            INI.Lesen(strSystemsprache, "DGVC6", "", strRes, strRes.Capacity, strFil)
            .Column8.HeaderText = strRes.ToString()
            .DataGridViewTextBoxColumn17.HeaderText = strRes.ToString()
        End With

    End Sub

    '------------------------------------
    ' Datenstruktur auslesen XML--------
    '------------------------------------
    Public Sub XML_Auslesen(ByVal openStream As IO.Stream)
        'Sprache offen
        '------------------
        Dim Strucrow As Byte
        ' Holds the name of the last element opened and then the code it maps to; it is reset to
        ' "" after each text, so only the first text of an element is taken.
        Dim Dekoderegion As String = ""
        Dim lenDS As Integer
        ' Start values for the highest Wartung and Umbau codes; after the loop the maximum plus
        ' one is appended as one extra code of each kind.
        Dim lenDStyp As Byte = 100
        Dim lenDSzeit As Byte = 140
        ' Running length estimate that starts at 6 and adds each non-empty value's length plus 3,
        ' e.g. values of 2 and 3 characters give 6 + 5 + 6 = 17.
        Dim lenDSLang As Short = 6
        ' The second index is the row, and row 0 stays empty; column 0 is the name, 1 the value, 2
        ' the label in the UI language and 3 the usage category.
        Dim GesamtDS(3, 0) As String 'Kundendatensatz 
        Dim strRes As New Text.StringBuilder(50)
        Dim strFil As String = My.Application.Info.DirectoryPath.ToString + "\RFIDDatenstruktur.ini"
        INI.Lesen("System", "LANG", "", strRes, strRes.Capacity, strFil)
        Dim SysLang As String = strRes.ToString()

        '-----------------------------FIN---------------------------------
        INI.Lesen("Kundensaetze", "KSs", "", strRes, strRes.Capacity, strFil)
        ' Space-separated codes of the customer fields; codes found in the XML are removed, so
        ' those still missing remain.
        Dim strKSs As String = strRes.ToString()


        Dim xr As XmlReader = New XmlTextReader(openStream) With {.XmlResolver = Nothing}
        While xr.Read()
            Select Case xr.NodeType
                Case XmlNodeType.Element
                    Dekoderegion = xr.Name
                Case XmlNodeType.Text
                    If Dekoderegion <> "" Then 'unsinnige Teile raus
                        ' Each text adds one row at the next index; Strucrow is a Byte, so an
                        ' index above 255 throws.
                        Strucrow = UBound(GesamtDS, 2) + 1
                        ReDim Preserve GesamtDS(3, Strucrow)
                        GesamtDS(0, Strucrow) = Dekoderegion 'Dekodernamen ,StrucKode , GesamtDS(x,y) x= Sparte y= Reihe 'wz 03.03.11
                        GesamtDS(1, Strucrow) = xr.Value 'Wert übergeben NAMES
                        lenDS = Len(GesamtDS(1, Strucrow))
                        If lenDS > 0 Then
                            lenDSLang += lenDS + 3 'Datenstruktur Sparte1 addieren
                        End If
                        ' The element name is mapped to its code through StrukturKodier, and that
                        ' code then keys both the label lookup and the usage lookup.
                        INI.Lesen("StrukturKodier", Dekoderegion, "", strRes, strRes.Capacity, strFil)
                        Dekoderegion = strRes.ToString()
                        INI.Lesen(SysLang, Dekoderegion, "", strRes, strRes.Capacity, strFil)
                        GesamtDS(2, Strucrow) = strRes.ToString()
                        INI.Lesen("Verwendung", Dekoderegion, "", strRes, strRes.Capacity, strFil)
                        GesamtDS(3, Strucrow) = strRes.ToString()
                        Select Case GesamtDS(3, Strucrow)
                            Case "Kunde" 'Auswertung der Datenstrukturverwendung
                                ' Drops this whole code from the list of customer fields still
                                ' missing, and not a part of a longer code.
                                strKSs = Replace(" " + strKSs + " ", " " + Dekoderegion + " ", " ") 'abziehen

                            Case "Wartung"
                                ' Wartung and Umbau codes must be numbers up to 255 or CByte
                                ' throws; only the largest of each kind is kept.
                                lenDS = CByte(Dekoderegion)
                                lenDStyp = Math.Max(lenDStyp, lenDS)

                            Case "Umbau"
                                lenDS = CByte(Dekoderegion)
                                lenDSzeit = Math.Max(lenDSzeit, lenDS)

                        End Select
                        Dekoderegion = ""
                    End If
            End Select
        End While
        xr.Close()
        xr = Nothing

        ' With no larger code in the XML, this appends " 101" for Wartung and " 141" for Umbau.
        Dekoderegion = " " + CStr(lenDStyp + 1) ' passend zu 8*12+1
        strKSs += Dekoderegion 'Wartung
        Dekoderegion = " " + CStr(lenDSzeit + 1) ' passend zu 8*17+1
        strKSs += Dekoderegion 'Umbau

        Dim aSeps() As String = {" "} 'Split for leere
        ' Splitting on spaces with RemoveEmptyEntries drops the blanks left by the padding in the
        ' Kunde replacement.
        Dim aKSs() As String = strKSs.Split(aSeps, StringSplitOptions.RemoveEmptyEntries)
        Strucrow = UBound(GesamtDS, 2) + 1 'Datenstruktur geht los bei 0 letzter Eintrag Laenge
        ' The new upper bound is the old one plus the number of remaining codes, which adds
        ' exactly one row per code.
        ReDim Preserve GesamtDS(3, Strucrow + UBound(aKSs)) '+series 
        For lenDS = 0 To UBound(aKSs)
            ' Rows for codes absent from the XML: StrukturDekodier maps each code back to a name,
            ' and the value column stays Nothing, which equals "" in the test below.
            INI.Lesen("StrukturDekodier", aKSs(lenDS), "", strRes, strRes.Capacity, strFil)
            GesamtDS(0, Strucrow) = strRes.ToString()
            INI.Lesen(SysLang, aKSs(lenDS), "", strRes, strRes.Capacity, strFil)
            GesamtDS(2, Strucrow) = strRes.ToString()
            INI.Lesen("Verwendung", aKSs(lenDS), "", strRes, strRes.Capacity, strFil)
            GesamtDS(3, Strucrow) = strRes.ToString()
            ' An empty Wartung or Umbau row gets the separator followed by today's date, so it
            ' shows two cells with the first one blank.
            If ((GesamtDS(3, Strucrow) = "Wartung" Or GesamtDS(3, Strucrow) = "Umbau") And GesamtDS(1, Strucrow) = "") Then
                'Wartung oder Umbau und leer    
                GesamtDS(1, Strucrow) = Chr(WUSeperator) + CStr(Now.Date)

            End If
            Strucrow += 1
        Next
        '------------------Sprache offen----------------------
        DSLang = 0
        With Form1


            ' Row 0 is skipped; each row goes to the grid for its usage category, and a row with
            ' any other category is not shown.
            For Strucrow = 1 To UBound(GesamtDS, 2)
                Select Case GesamtDS(3, Strucrow)
                    Case "RALVOVEL", "VEMu"
                        .DataGridView6.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), GesamtDS(1, Strucrow))

                    Case "Kunde"
                        .DataGridView2.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), GesamtDS(1, Strucrow))

                    Case "Wartung"

                        ' The limit of 3 keeps any further separators inside the last cell, so a
                        ' value of four parts gives three cells.
                        Dim a() As String = Split(GesamtDS(1, Strucrow), Chr(WUSeperator), 3)

                        Select Case a.Length
                            Case 1
                                .DataGridView3.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), a(0))

                            Case 2
                                .DataGridView3.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), a(0), a(1))

                            Case 3
                                .DataGridView3.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), a(0), a(1), a(2))

                        End Select

                    Case "Umbau"

                        Dim a() As String = Split(GesamtDS(1, Strucrow), Chr(WUSeperator), 3)

                        Select Case a.Length
                            Case 1
                                .DataGridView4.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), a(0))

                            Case 2
                                .DataGridView4.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), a(0), a(1))

                            Case 3
                                .DataGridView4.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), a(0), a(1), a(2))

                        End Select

                    Case "Systemintern"
                        .DataGridView5.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), GesamtDS(1, Strucrow)) 'Datastrucname
                        ' DSLANG overrides the computed length with its own value plus one; CInt
                        ' throws if that value is not numeric.
                        If GesamtDS(0, Strucrow) = "DSLANG" Then
                            DSLang = CInt(GesamtDS(1, Strucrow))
                            DSLang += 1
                        End If


                    Case "PolVar"
                        ' With a limit of 4, any fifth part stays inside the fourth cell.
                        Dim a() As String = Split(GesamtDS(1, Strucrow), PolVarSeperator, 4)

                        Select Case a.Length
                            Case 1
                                .DataGridView1.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), a(0))

                            Case 2
                                .DataGridView1.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), a(0), a(1))

                            Case 3
                                .DataGridView1.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), a(0), a(1), a(2))

                            Case 4
                                .DataGridView1.Rows.Add(GesamtDS(2, Strucrow), GesamtDS(0, Strucrow), a(0), a(1), a(2), a(3))

                        End Select

                End Select
            Next

        End With
        '-------------------------------------------Sprache offen-----------
        If DSLang = 0 Then DSLang = lenDSLang 'Weil als interner 1. gesehen wird
        ' Called last, once the grids and DSLang are filled.
        Form1.ProzV()
    End Sub

    '------------------------------------
    ' Datenstruktur -> XML --------------
    '------------------------------------
    Public Sub XML_Gen(ByVal strDS As String)

        ' Builds a Kundendaten root holding one item element with one child per entry; each child
        ' is named by the text before the first "=" and holds the rest as its text.
        Dim xmlDoc As New XmlDocument
        Dim xmlDecl As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        Dim root As XmlElement = xmlDoc.CreateElement("Kundendaten")
        xmlDoc.InsertBefore(xmlDecl, xmlDoc.DocumentElement)
        xmlDoc.AppendChild(root)

        Dim xmlItemNode As XmlElement = xmlDoc.CreateElement("item")
        xmlDoc.DocumentElement.PrependChild(xmlItemNode)

        Dim listDS() As String = strDS.Split(ChrW(StrSeperator))
        Dim tempItem As String
        For Each tempItem In listDS 'tempItem one DSString
            ' InStr is 1-based and returns 0 when there is no "="; only the first "=" splits, so a
            ' value may contain more of them.
            Dim intPos As UInt16 = InStr(tempItem, "=")
            ' intPos > 1 skips entries with no "=" or an empty name. A name that is not a valid XML
            ' name makes CreateElement throw.
            If intPos > 1 Then
                Dim xmlNode As XmlElement = xmlDoc.CreateElement(Left(tempItem, intPos - 1))
                Dim xmlValueNode As XmlText = xmlDoc.CreateTextNode(Mid(tempItem, intPos + 1))

                xmlItemNode.AppendChild(xmlNode)
                xmlNode.AppendChild(xmlValueNode)
            End If
        Next

        Dim filename As String = My.Application.Info.DirectoryPath.ToString + "\"
        ' The path is relative to the application folder, and Save throws if the DATA folder is
        ' missing; two saves in the same second write the same file.
        Dim savename As String = "DATA\" + Format(Now, "yyyyMMdd-HHmmss") + "_TYPED.xml"
        xmlDoc.Save(filename + savename)

        filename = My.Application.Info.DirectoryPath.ToString + "\RFID.exe"
        ' The relative path is passed in quotes, which keep its backslash where arguments are
        ' split by shell rules, with "true"; outside the admin title, the current TagID is added
        ' as well.
        savename = """" + savename + """ true"
        If Form1.Text <> "MemoryMotor2.0 Adminversion" Then
            savename = savename + " " + TagID.ToString()
        End If
        ' Output is redirected so the tag number printed by RFID.exe can be read, which needs
        ' UseShellExecute set to False.
        Dim p As New Process()
        With p.StartInfo
            .FileName = filename
            .CreateNoWindow = True
            .RedirectStandardOutput = True
            .UseShellExecute = False
            .Arguments = savename
        End With

        p.Start()
        ' Waits up to 40 seconds; on a timeout the process is killed and a warning shown, but the
        ' output is still read and checked below.
        If Not p.WaitForExit(40000) Then
            p.Kill()
            MessageBox.Show("Der RFID-TAG konnte nicht beschrieben werden!", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        Dim sr As IO.StreamReader = p.StandardOutput
        Dim ptrecv As String = sr.ReadToEnd()
        sr.Close()
        p.Dispose()
        ' Only the first line counts, because the split treats CR and LF as separate characters,
        ' e.g. "1234" CR LF "OK" gives "1234".
        Dim msg As String = ptrecv.Split(vbCrLf.ToCharArray())(0)
        ' A numeric first line becomes the new TagID; anything else resets it to 0, which is
        ' reported as a failure together with that line.
        If IsNumeric(msg) Then
            TagID = CInt(msg)
        Else
            TagID = 0
        End If

        If TagID = 0 Then
            MessageBox.Show("Der RFID-TAG konnte nicht beschrieben werden!" + vbCrLf + msg, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            MessageBox.Show("Der RFID-TAG ist beschrieben!", "Erfolgsmeldung", MessageBoxButtons.OK)
        End If

    End Sub

    ''' <summary>
    ''' Wrappers for the kernel32 profile functions: Lesen copies at most Size characters into the
    ''' StringBuilder and returns the count copied, and Schreiben creates the section or key if it
    ''' is missing.
    ''' </summary>
    Public Class INI
        '		Deklaration der API-Zu greifenden Methoden
        Declare Function Lesen Lib "kernel32" Alias "GetPrivateProfileString" _
          (ByVal Sektion As String, ByVal Key As String, ByVal StandartVal As String, ByVal Result As System.Text.StringBuilder _
           , ByVal Size As Int32, ByVal Dateiname As String) As Int32

        Declare Function Schreiben Lib "kernel32" Alias "WritePrivateProfileString" _
          (ByVal Sektion As String, ByVal Key As String, ByVal Value As String, ByVal Dateiname As String) As Integer
    End Class

End Module
