Imports System.IO

Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Windows Forms file dialogs need the single-threaded apartment that STAThread sets.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub

    Private Sub NetlistInSelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NetlistInSelectButton.Click
        'The first line is to declare the dialog box as Dialofg
        Dim myStream As Stream
        Dim openFileDialog1 As New OpenFileDialog()

        openFileDialog1.InitialDirectory = "c:\"
        openFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 2 selects "All files".
        openFileDialog1.FilterIndex = 2
        ' RestoreDirectory puts the current directory back after the dialog. cardamom.ini and
        ' NodeTran.txt are opened by relative path, so they resolve against that directory.
        openFileDialog1.RestoreDirectory = True

        'We are testing whether the Dialog box is an Ok dialogbox or not
        'We are testing whether the click on opening the button is an Ok function of the Windows system or not
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The stream is opened only to confirm the file can be opened and is then closed. The
            ' button Text keeps the chosen path, and black text marks it as chosen.
            myStream = openFileDialog1.OpenFile()
            If (myStream IsNot Nothing) Then
                NetlistInSelectButton.ForeColor = Color.Black
                NetlistInSelectButton.Text = openFileDialog1.FileName
                MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Successfully Found Input Netlist" & vbCrLf
                myStream.Close()
            End If
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Declarations for reading .ini files
        Dim inFile As StreamReader
        Dim inString As String
        Dim bString As String

        'open .ini file if it exists
        If File.Exists("cardamom.ini") Then
            inFile = File.OpenText("cardamom.ini")

            While inFile.Peek <> -1
                inString = inFile.ReadLine
                If inString.Length > 4 Then
                    ' The key is the first three characters, and the value starts at index 4 after
                    ' the separator. "OUT C:\sim\out.cir" gives key "OUT" and value
                    ' "C:\sim\out.cir". Lines of four characters or fewer, such as a key with an
                    ' empty value, are skipped.
                    bString = inString.Substring(0, 3)
                    inString = inString.Substring(4, inString.Length - 4)
                    inString = inString.TrimStart(" ")
                    inString = inString.TrimEnd(" ")

                    Select Case bString
                        Case "NET"
                            ' Input and output paths are restored only if the file still exists,
                            ' but the button turns black either way. Folder paths are restored
                            ' without a check.
                            If (File.Exists(inString)) Then
                                NetlistInSelectButton.Text = inString
                            End If
                            NetlistInSelectButton.ForeColor = Color.Black

                        Case "SCH"
                            If (File.Exists(inString)) Then
                                SelectSchematicButton.Text = inString
                            End If
                            SelectSchematicButton.ForeColor = Color.Black

                        Case "OUT"
                            If (File.Exists(inString)) Then
                                OutFileButton.Text = inString
                            End If
                            OutFileButton.ForeColor = Color.Black

                        Case "MOD"
                            ModelPathButton.Text = inString
                            ModelPathButton.ForeColor = Color.Black

                        Case "SCK"
                            SubcktPathButton.Text = inString
                            SubcktPathButton.ForeColor = Color.Black

                    End Select

                End If

            End While

            'Close file when done
            inFile.Close()

        End If

    End Sub

    Private Sub OpenFileDialog1_FileOk_1(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk

    End Sub

    Private Sub SelectSchematicButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectSchematicButton.Click
        'The first line is to declare the dialog box as Dialofg
        Dim myStream As Stream
        Dim openFileDialog1 As New OpenFileDialog()

        openFileDialog1.InitialDirectory = "c:\"
        openFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        openFileDialog1.FilterIndex = 2
        openFileDialog1.RestoreDirectory = True

        'We are testing whether the Dialog box is an Ok dialogbox or not
        'We are testing whether the click on opening the button is an Ok function of the Windows system or not
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            myStream = openFileDialog1.OpenFile()
            If (myStream IsNot Nothing) Then
                SelectSchematicButton.ForeColor = Color.Black
                SelectSchematicButton.Text = openFileDialog1.FileName
                MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Successfully Found Input Schematic" & vbCrLf
                myStream.Close()
            End If
        End If
    End Sub

    Private Sub OutFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutFileButton.Click
        Dim myStream As Stream
        Dim saveFileDialog1 As New SaveFileDialog()

        saveFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        saveFileDialog1.FilterIndex = 2
        saveFileDialog1.RestoreDirectory = True

        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            ' SaveFileDialog.OpenFile creates or truncates the file, so choosing an existing file
            ' empties it right away.
            myStream = saveFileDialog1.OpenFile()
            If (myStream IsNot Nothing) Then
                OutFileButton.ForeColor = Color.Black
                OutFileButton.Text = saveFileDialog1.FileName
                MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Successfully Opened Output File" & vbCrLf
                myStream.Close()
            End If
        End If

    End Sub

    Private Sub ModelPathButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelPathButton.Click
        Dim dlg As New FolderSelect

        dlg.InitialDirectory = "C:\"
        dlg.InitialDirectoryExpanded = True
        dlg.ShowHiddenDirectory = False
        dlg.ShowSystemDirectory = False

        If (dlg.ShowDialog() = DialogResult.OK) Then
            ModelPathButton.Text = dlg.fullPath
            ModelPathButton.ForeColor = Color.Black
        End If

    End Sub

    Private Sub SubCktPathButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubcktPathButton.Click
        Dim dlg As New FolderSelect

        dlg.InitialDirectory = "C:\"
        dlg.InitialDirectoryExpanded = True
        dlg.ShowHiddenDirectory = False
        dlg.ShowSystemDirectory = False

        If (dlg.ShowDialog() = DialogResult.OK) Then
            SubcktPathButton.Text = dlg.fullPath
            SubcktPathButton.ForeColor = Color.Black
        End If
    End Sub

    Private Sub NodeReportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NodeReportButton.Click

        Dim nodeText As String
        Dim inFile As StreamReader
        Dim NodeForm As New NodeForm()

        NodeForm.NodeRichTextBox.Text = ""
        ' Shows an empty window when no report has been written in the current directory.
        If File.Exists("NodeTran.txt") Then
            inFile = File.OpenText("NodeTran.txt")

            nodeText = inFile.ReadToEnd

            NodeForm.NodeRichTextBox.Text = nodeText

            inFile.Close()

        End If

        NodeForm.Show()

    End Sub

    Private Sub NetlistReportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NetlistReportButton.Click

        Dim netlistText As String
        Dim inFile As StreamReader
        Dim NodeForm As New NodeForm()

        NodeForm.NodeRichTextBox.Text = ""
        NodeForm.Text = "Spice Netlist"
        ' The path comes from the button text, and a missing file gives an empty window.
        If File.Exists(OutFileButton.Text) Then
            inFile = File.OpenText(OutFileButton.Text)

            netlistText = inFile.ReadToEnd

            NodeForm.NodeRichTextBox.Text = netlistText

            inFile.Close()

        End If

        NodeForm.Show()

    End Sub

    Private Sub ProcessButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProcessButton.Click

        'Master process driver
        'It calls all the sub-processes
        'First Arrays are assembled and some elementary processing is done
        Dim spiceComponent(512) As spiceElement
        ' Fixed capacities: components 0 to 512, net names 0 to 8191, control slots 0 to 127.
        Dim nodeTrans(8191) As String
        Dim controlArray(127) As String
        Dim literalString As String = ""

        'Read the circad netlist stream; byte by stream
        Dim byteArray(1048575) As Byte
        ' byteArray holds at most 1048576 bytes of netlist.
        Dim byteCount As Integer

        'Read the circad netlist stream into the component element array
        Dim totalElements As Integer

        'Initialize messages box
        MessagesRichTextBox.Text = ""

        'Read the circad netlist stream; byte by stream
        ByteReadCircad(byteArray, byteCount)

        'read the circad netlist stream into the component element array
        ReadCircadNetList(spiceComponent, nodeTrans, byteArray, byteCount, totalElements)

        ' Order matters. ReadCircadSchematic needs nodeTrans from the netlist pass. WritePreamble
        ' creates the output file and every later writer appends to it. Includes and literals come
        ' before the element lines, and the control block comes after .END. When no component is
        ' found, nothing is written and the paths are not saved.
        If totalElements > 0 Then
            ReadCircadSchematic(spiceComponent, nodeTrans, totalElements, controlArray, literalString)
            WritePreamble()
            WriteIncludes(spiceComponent, totalElements, literalString)
            WriteNetlist(spiceComponent, totalElements)
            WriteControlBlock(controlArray)
            WriteNodeTranslationFile(nodeTrans)
            SaveButtonStatus()
        End If

    End Sub

    'byteArray
    'first dimension of the bistream array -- it can be big!  Allocate it statically!
    Private Sub ByteReadCircad(ByRef byteArray() As Byte, ByRef byteCount As Integer)

        'We have a opened netlist file
        ' A netlist that is not chosen or no longer exists leaves byteCount at 0, so nothing is
        ' processed.
        If Not File.Exists(NetlistInSelectButton.Text) Then
            MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Circad Netlist not found: " & NetlistInSelectButton.Text & vbCrLf
            Exit Sub
        End If
        Dim fs As FileStream = New FileStream(NetlistInSelectButton.Text, FileMode.Open)
        'This BR reads in the byteStream
        Dim br As BinaryReader = New BinaryReader(fs)

        'initialize output pointer variable
        br.BaseStream.Seek(0, SeekOrigin.Begin)

        'We read the byteStream until the end of the netlist is reached
        'This is because EOF is reached
        While (True)
            ' Any exception ends the read, whether it is the end of the file or running past the
            ' end of byteArray. byteCount is then the number of bytes stored.
            Try
                'read the byte into an array
                byteArray(byteCount) = br.ReadByte()
            Catch
                'When exception is triggered as result of EOF then exit (nice how)
                Exit While
            End Try
            'Use the integer byteCount to keep track on where we are in the byteArray
            byteCount = byteCount + 1
        End While

        'Close down
        br.Close()
        fs.Close()

        'Messages
        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Circad Netlist Stream Read"

    End Sub

    ''' <summary>
    ''' Hand-rolled line reader over the byte buffer. getPtr is Static, so the read position
    ''' survives between calls and between runs of Process. It goes back to 0 only when "EOF" is
    ''' returned, so each pass must read through to "EOF" before the next run can start again at
    ''' byte 0.
    ''' </summary>
    Function bArrayReadline(ByVal byteArray() As Byte, ByVal byteCount As Integer) As String
        'There is an unconditional readline function in Visual Basic, but
        'it does not work correctly when a Circad netlist is used as an input
        'The Cicad ascii netlist contains a <cr> + <lf> and is ok; a standalone
        '<lf> from the Circad netlist causes an erroniously recognized <cr>
        'So here is a constructed readline function

        Static getPtr As Integer = 0
        Dim outString As String = ""

        If getPtr < byteCount Then
            ' read the string until a <cr><lf> is found, or an isoloated <cf> or <lf> is located
            While byteArray(getPtr) <> 10 And byteArray(getPtr) <> 13 And getPtr < byteCount
                outString = outString & ChrW(byteArray(getPtr))
                getPtr = getPtr + 1
            End While
            'Remove excess <lf> & <cr> found at the end of the string
            While byteArray(getPtr) = 10 Or byteArray(getPtr) = 13
                ' Skips the whole run of CR and LF bytes, so "\r\n", a lone "\n" and any number of
                ' blank lines all collapse. A blank line is returned only at the very start of the
                ' buffer. For example, "R1\r\n\r\nC1" yields "R1" and then "C1".
                getPtr = getPtr + 1
            End While
        Else
            ' Callers stop on the literal text "EOF", so a netlist line that reads exactly EOF
            ' ends parsing the same way.
            outString = "EOF"
            MessagesRichTextBox.Text = MessagesRichTextBox.Text & "EOF found in Circad Netlist" & vbCrLf
            getPtr = 0
        End If

        Return outString

    End Function

    ''' <summary>
    ''' Two passes over the byte buffer. The first collects components between "--- PARAMETERS ---"
    ''' and "--- NAME ---". The second collects nets and their connections until EOF.
    ''' </summary>
    Private Sub ReadCircadNetList(ByRef spiceComponent() As spiceElement, ByRef nodeTrans() As String, ByVal byteArray() As Byte, ByVal byteCount As Integer, ByRef totalElements As Integer)
        'Read the circad netlist stream into the component element array
        Dim subString As String

        Dim x As Integer = 0
        Dim initArray(16) As String
        Dim currentLine As String
        Dim ptr As Integer = 0
        Dim unravelPtr As Integer = 0
        Dim connectionString As String
        Dim netNode As Integer = 0
        Dim pin As Integer = 0
        Dim substring2 As String

        'cardamom can process a maximum of 512 nodes
        'If more that this number of nodes are extracted from the Circad netlist
        'then an error condition is reported
        'cardamom must be recompiled to include more netlist nodes

        '-------------------------------------------------------------------
        'Netlist processing Part 1
        '  Get the component information from the netlist file; nodes, Rdes, value, translated to array of spiceComponent

        'Initialize the spiceComponent record
        totalElements = 0
        x = 0
        Do
            initArray(x) = "        "
            x = x + 1
        Loop Until x > 15

        x = 0
        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "ReadCircadNetlist Operation Started" & vbCrLf

        'Read the Circad netlist stream into currentLine until the "--- PARAMETERS ---"
        'is found.  Get the refdes into spiceComponent(x).refDes

        Do
            ' Skips everything up to the "--- PARAMETERS ---" header, where the component list
            ' begins.
            currentLine = bArrayReadline(byteArray, byteCount)
            If currentLine = "EOF" Then Exit Do
            ptr = currentLine.IndexOf("--- PARAMETERS ---")
        Loop Until ptr >= 0

        Do
            If currentLine = "EOF" Then Exit Do

            currentLine = bArrayReadline(byteArray, byteCount)
            If currentLine = "EOF" Then Exit Do
            ' Chr(12) is a form feed, so page-break lines are skipped.
            If currentLine <> "" And currentLine <> Chr(12) Then
                'CDROM - page flag trap -- don't know when else to look for this
                subString = currentLine.PadRight(15).Substring(0, 15)
                subString = subString.TrimEnd(" ")
                ' Page headers and the "--- NAME ---" line are not components. "--- NAME ---" also
                ' ends this loop.
                If subString <> Chr(12) & "SCHEMATIC NET" And subString <> "--- NAME ---" Then
                    'Initialize and fill in the components refdes
                    x = x + 1
                    spiceComponent(x).refDes = subString
                    'Initialize and fill in the components node configuration array
                    spiceComponent(x).nodes = initArray.Clone
                    ' Twenty spaces mean "unset". WriteIncludes skips fields that start with a
                    ' space, and WriteNetlist trims them to "" so they are left out of the element
                    ' line.
                    spiceComponent(x).addparams = "                    "
                    spiceComponent(x).subcircuit = "                    "
                    spiceComponent(x).models = "                    "
                    MessagesRichTextBox.Text = MessagesRichTextBox.Text & subString & " "
                    'Fill in the value
                    'The component value may be on this line, or it may be on a continuation line
                    If currentLine.Length > 42 Then
                        'The component value is located on the current line
                        currentLine = currentLine.Substring(42, currentLine.Length - 42)
                        If currentLine.Length < 25 Then
                            subString = currentLine
                        Else
                            subString = currentLine.Substring(0, 25)
                        End If

                        'filter out extraneous characters found in the value string
                        subString = subString.TrimEnd(" ")
                        ' Only the first "æ" is replaced, so "4.7æF" becomes "4.7uF". The "ê" and
                        ' "?" steps below also change only the first occurrence.
                        ptr = subString.IndexOf("æ"c)
                        If ptr <> -1 Then
                            ' We found a micron symbol which the OCR read as an "æ"
                            ' Circad doesn't suffix it's unit codes like normal people
                            subString = subString.Substring(0, ptr) & "u" & subString.Substring(ptr + 1, subString.Length - ptr - 1)
                        End If

                        'Look for and eliminate inconvenient stuff in the strings
                        'Especially spaces buried in the part number
                        ptr = subString.IndexOf("ê"c)
                        If ptr <> -1 Then
                            subString = subString.Substring(0, ptr) & " " & subString.Substring(ptr + 1, subString.Length - ptr - 1)
                        End If

                        'Look for other inconvenient stuff in the value (?)
                        ptr = subString.IndexOf("?")
                        If ptr <> -1 Then
                            subString = subString.Substring(0, ptr) & "" & subString.Substring(ptr + 1, subString.Length - ptr - 1)
                        End If

                        'subString now contains the string we found for the component value
                        'The nature of the value field depends on the element type
                        substring2 = spiceComponent(x).refDes.Substring(0, 1)
                        ' The first letter of the refdes decides the field. "X3 OPAMP1" fills
                        ' subcircuit, "Q1 2N2222" fills models, and "R1 10K" fills value.
                        Select Case substring2
                            Case "X"
                                spiceComponent(x).subcircuit = subString
                            Case "S"
                                spiceComponent(x).models = subString
                            Case "D"
                                spiceComponent(x).models = subString
                            Case "Q"
                                spiceComponent(x).models = subString
                            Case "J"
                                spiceComponent(x).models = subString
                            Case "M"
                                spiceComponent(x).models = subString
                            Case "Z"
                                spiceComponent(x).models = subString
                            Case Else
                                spiceComponent(x).value = subString
                        End Select

                        'Display for the user
                        MessagesRichTextBox.Text = MessagesRichTextBox.Text & subString & " "

                    End If

                End If
            End If

        Loop Until subString = "--- NAME ---"

        totalElements = x
        x = 0
        MessagesRichTextBox.Text = MessagesRichTextBox.Text & vbCrLf & "Finished Gathering Components" & vbCrLf

        'Assume that the Ground node AKA as "GND" is always node 0
        'This is true for Spice -- maybe not for other simulators
        nodeTrans(0) = "GND"
        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "spiceComponent.Length = " & totalElements & vbCrLf

        'Read the Circad netlist stream into currentLine until the "NODE LIST" is found.
        'Translate netnodes to nodes
        Do

            'We can obviously EOF here since we did an EOF exit in the previous loop
            'The combination of multiple EOF statements and the unstructured if statements
            'scope difficulties demand liberal use of EOF exit screens
            If currentLine = "EOF" Then Exit Do
            currentLine = bArrayReadline(byteArray, byteCount)
            If currentLine = "EOF" Then Exit Do
            If currentLine <> "EOF" And currentLine <> "END OF FILE" Then
                If currentLine <> "" And currentLine <> Chr(12) Then
                    ' was the readline statement return null, tabbed, or end of page
                    If currentLine.Substring(0, 1) <> " " Then
                        'is the readline statement return beginning with a space AKA a connection?
                        'Means that we have found a netnode name beginning with col 0

                        'Does the netnode name extend only to the end of the line?
                        x = x + 1
                        ' Net numbers follow the order in which net names appear, starting at 1.
                        ' GND and "END OF FILE" give their number back through x - 1, so nets VCC,
                        ' GND, OUT map to 1, 0, 2.
                        netNode = x
                        'Circad limits the length of netlist lines to 80 characters so any netnode name that extends to the end of the line
                        'will extend to 80 characters;
                        'the absence of "CONNECTIONS" after the netnode is just Circad's natural tendency
                        If currentLine.Length >= 15 Then
                            subString = currentLine.Substring(0, 15)
                        Else
                            subString = currentLine
                        End If
                        subString = subString.TrimEnd(" ")
                        If subString <> "END OF FILE" And subString <> "GND" Then
                            'We found a meaningful netnode; store it away and map it to a numerical node
                            nodeTrans(x) = subString
                            MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Net " & subString & " Found" & vbCrLf
                            MessagesRichTextBox.Text = MessagesRichTextBox.Text & "...mapping to numerical node " & x & vbCrLf
                        Else
                            'Not a meaningful net -- higher level Do loop supervisory process will guide the next action
                            x = x - 1
                        End If
                    End If

                    If subString = "GND" Then
                        'requires a different test if ground node is detected because GND is the first node
                        'AKA node 0 and not return to or above this point
                        netNode = 0
                        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "GND node found" & vbCrLf
                    End If
                    ' Enters the connection loop through its test at unravelTest, so one token is
                    ' taken per pass while currentLine is not empty.
                    GoTo unravelTest

' Each pass removes the previous token and the spaces after it, then takes the next
' space-delimited token. The first token removed is the net name, and after that it is the last
' connection. For example, "VCC            R1-1 C1-2" gives "R1-1", then "C1-2", and then
' currentLine is empty.
unravelNext:
                    ' currentLine will now read the following connections at the end of the the current line or on succeeding lines
                    ' get first component listed and map it to the current netnode, get it's refdes
                    ' get second component listed and map it to the current netnode, etc.
                    currentLine = currentLine.Substring(subString.Length, currentLine.Length - subString.Length)
                    currentLine = currentLine.TrimStart(" ")
                    ptr = currentLine.IndexOf(" ")
                    If ptr = -1 Then
                        subString = currentLine
                        currentLine = ""
                    Else
                        subString = currentLine.Substring(0, ptr)
                    End If

                    MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Connection found " & subString & vbCrLf

                    ' Connections have the form REFDES-PIN; tokens without "-" are skipped.
                    ptr = subString.IndexOf("-")
                    If ptr >= 0 Then
                        connectionString = subString.Substring(0, ptr)
                        'obtain spiceComponent index number for refdes from the found connection string
                        unravelPtr = 0
                        While unravelPtr <= totalElements AndAlso spiceComponent(unravelPtr).refDes <> connectionString
                            unravelPtr = unravelPtr + 1
                        End While

                        'get the node number
                        connectionString = subString.Substring(ptr + 1, subString.Length - ptr - 1)

                        ' Letter pins become SPICE node positions. C, B, E become 1, 2, 3
                        ' (collector, base, emitter order), D, G, S become 1, 2, 3 (drain, gate,
                        ' source), and A, K become 1, 2 (anode, cathode). Numeric pins pass through
                        ' unchanged. A pin of any other letter, or of a refdes not in the component
                        ' section, is not connected.
                        Select Case connectionString
                            Case "E"
                                connectionString = "3"
                            Case "B"
                                connectionString = "2"
                            Case "C"
                                connectionString = "1"
                            Case "A"
                                connectionString = "1"
                            Case "K"
                                connectionString = "2"
                            Case "D"
                                connectionString = "1"
                            Case "G"
                                connectionString = "2"
                            Case "S"
                                connectionString = "3"
                        End Select
                        If unravelPtr <= totalElements AndAlso IsNumeric(connectionString) Then
                            pin = CInt(connectionString)

                            'Connect net "netNode to spiceElement(unravelPtr)"
                            spiceComponent(unravelPtr).nodes(pin) = netNode
                            MessagesRichTextBox.Text = MessagesRichTextBox.Text & "spiceComponent(" & unravelPtr & ") Pin #" & pin & " to Net#" & netNode & vbCrLf
                        End If
                    End If
unravelTest:
                    'Keep unravelling while connections remain on the current line
                    If currentLine <> "" Then GoTo unravelNext
                End If
            End If
        Loop Until currentLine = "EOF"
    End Sub

    ''' <summary>
    ''' Scans every schematic line for directives at any position, and one line may carry several.
    ''' </summary>
    Private Sub ReadCircadSchematic(ByRef spiceComponent() As spiceElement, ByVal nodeTrans() As String, ByVal totalElements As Integer, ByRef controlArray() As String, ByRef literals As String)
        'This procedure reads the user's schematic into cardamom.
        'circad's schematics are defined with an ascii text schematic file;
        'Special commands in the schematic provides the interface for
        '  spice parameters;  .OPTIONS, .PARAMS, .INCLUDE directives
        '
        '   .ADDP     for added parameters related to a particular circuit element
        '   .CONTROL  for commands from specific to the .control block in spice
        '   .OPTIONS  for globalized .OPTIONS statements that should appear before the .control block
        '   .PARAMS   for globalized parameter statements that should appear before the .control block

        Dim currentLine As String
        Dim refDes As String
        Dim controlIndex As Integer
        Dim ptr As Integer

        ' Without a schematic the netlist is written without its directives.
        If Not File.Exists(SelectSchematicButton.Text) Then
            MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Schematic File not found: " & SelectSchematicButton.Text & vbCrLf
            Exit Sub
        End If
        Dim sr As StreamReader = File.OpenText(SelectSchematicButton.Text)

        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Begin Reading Schematic File" & vbCrLf

        ' Search for lines containing an ".ADDP" - add parameters to a particular component
        While sr.Peek() <> -1

            currentLine = sr.ReadLine()
            ' Look for String .ADDP
            ptr = currentLine.IndexOf(".ADDP")

            If ptr <> -1 Then
                'We found a .ADDP imbeded in this line
                currentLine = currentLine.Substring(ptr + 5, currentLine.Length - ptr - 5)
                currentLine = currentLine.TrimStart(" ")

                'Isolate the refdes
                ptr = currentLine.IndexOf(" ")
                If ptr <> -1 Then
                    refDes = currentLine.Substring(0, ptr)
                    currentLine = currentLine.Substring(ptr, currentLine.Length - ptr)

                    'See if we can find refDes; if so connect directive to that object
                    ptr = 0
                    ' Searches slots 0 to totalElements. When no refdes matches, the directive is
                    ' not attached to anything.
                    While ptr <= totalElements And spiceComponent(ptr).refDes <> refDes
                        ptr = ptr + 1
                    End While

                    'Did we sucessfully find a matching refdes
                    If spiceComponent(ptr).refDes = refDes Then
                        'We found the refdes; we now ready to connect .addp info to the object

                        'Filter for spice netlist node substitutions
                        currentLine = filterVoltageNodes(currentLine, nodeTrans)

                        'Attach the parameters
                        spiceComponent(ptr).addparams = currentLine

                        'Give a message to the user
                        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "--Added Parameters for: " & refDes & vbCrLf
                        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "     " & currentLine & vbCrLf
                    End If
                End If
            End If

            ' Look for String .CONTROL
            ' Search for lines containing a ".CONTROL" - add simulation parameters
            ' These come only from a schematic file
            ptr = currentLine.IndexOf(".CONTROL")
            If ptr <> -1 Then
                'We found a .CONTROL imbeded in this line
                currentLine = currentLine.Substring(ptr + 8, currentLine.Length - ptr - 8)
                currentLine = currentLine.TrimStart(" ")

                'Isolate the control index number
                ptr = currentLine.IndexOf(" ")
                If ptr <> -1 Then
                    refDes = currentLine.Substring(0, ptr)
                    currentLine = currentLine.Substring(ptr, currentLine.Length - ptr)

                    ' Simulation node number found
                    ' Now attach the simulation parameters to this node number

                    'Filter for spice netlist node substitutions
                    currentLine = filterVoltageNodes(currentLine, nodeTrans)

                    'Attach the simulation parameters to the control array
                    Try
                        ' The ordinal is the slot in controlArray (0 to 127). The control block
                        ' therefore follows ordinal order, not file order, and a repeated ordinal
                        ' keeps only its last line. A non-numeric ordinal puts "ERROR !!!!" into
                        ' slot 127.
                        controlIndex = CInt(refDes)
                    Catch e As Exception
                        ' Trap for a potential runtime exception generated by missing ordinal
                        ' This step can stop the entire simulation run if a number is not supplied
                        MessageBox.Show("I think you forgot an ordinal in one of your .CONTROL statements" & vbCrLf & _
                                        "Your simulation is certainly toast, and you better go fix it!")
                        currentLine = "ERROR !!!!"
                        controlIndex = 127
                    End Try
                    controlArray(controlIndex) = currentLine

                    'Give a Messages report to the user
                    MessagesRichTextBox.Text = MessagesRichTextBox.Text & "--Added to Control Array #: " & refDes & vbCrLf
                    MessagesRichTextBox.Text = MessagesRichTextBox.Text & "     " & currentLine & vbCrLf

                End If

            End If

            ' Search for lines containing a ".OPTIONS" - globalize these statements to the entire netlist
            ' These come only from a schematic file
            ptr = currentLine.IndexOf(".OPTIONS")
            If ptr <> -1 Then

                ' beginning of .OPTIONS string found
                '   grab the entire string from the .OPTIONS to the end of the line
                '   we allow the user to join multiple .OPTIONS statements on a single line
                '   if the line becomes too long for spice, it is his fault

                ' filter unused spaces
                currentLine = currentLine.Substring(ptr, currentLine.Length - ptr)

                ' global options string
                literals = literals & currentLine & vbCrLf

                'inform the user
                MessagesRichTextBox.Text = MessagesRichTextBox.Text & "--Literal Found: " & vbCrLf
                MessagesRichTextBox.Text = MessagesRichTextBox.Text & "     " & currentLine & vbCrLf

            End If

            ' Search for lines containing a ".PARAM"
            ' Spec does not say that these statements must be before the .control portion of the netfile,
            ' but spice seems to fail if .PARAM statements are found after the .control sub-network
            ' These come only from a schematic file
            ptr = currentLine.IndexOf(".PARAM")
            If ptr <> -1 Then
                ' beginning of .PARAM string found
                '   grab the entire string from the .PARAM to the end of the line
                '   we allow the user to join multiple .PARAM statements on a single line
                '   if the line becomes too long for spice, it is his fault

                ' filter unused spaces
                currentLine = currentLine.Substring(ptr, currentLine.Length - ptr)

                ' global param string
                literals = literals & currentLine & vbCrLf

                'inform the user
                MessagesRichTextBox.Text = MessagesRichTextBox.Text & "--Literal Found: " & vbCrLf
                MessagesRichTextBox.Text = MessagesRichTextBox.Text & "     " & currentLine & vbCrLf

            End If

            ' Search for lines containing a ".INCLUDE"
            ' Spec does not say that these must be before the .control protion of the netfile,
            ' but SMART does place them before the .control secion
            ' These come only from a schematic file
            ptr = currentLine.IndexOf(".INCLUDE")
            If ptr <> -1 Then
                ' beginning of .INCLUDE string found
                '   grab the entire string from the .INCLUDE to the end of the line
                '   we allow the user to join multiple .INCLUDE statements on a single line
                '   if the line becomes too long for spice, it is his fault

                ' filter unused spaces
                currentLine = currentLine.Substring(ptr, currentLine.Length - ptr)

                ' global param string
                literals = literals & currentLine & vbCrLf

                'inform the user
                MessagesRichTextBox.Text = MessagesRichTextBox.Text & "--Literal Found: " & vbCrLf
                MessagesRichTextBox.Text = MessagesRichTextBox.Text & "     " & currentLine & vbCrLf

            End If

        End While

        sr.Close()
        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Done Reading Schematic File" & vbCrLf

    End Sub

    ''' <summary>
    ''' Rewrites node names inside v(...) to SPICE node numbers; text outside v(...) is copied as
    ''' is.
    ''' </summary>
    Function filterVoltageNodes(ByVal inString As String, ByVal nodeTrans() As String) As String
        Dim outString As String
        Dim filterString As String
        Dim filterChar As String
        Dim ptr As Integer
        filterString = ""
        Dim commaPtr As Integer
        Dim parenPtr As Integer
        Dim v2Ptr As Integer
        Dim x As Integer

        outString = ""
        filterChar = ""
        ptr = -1
        commaPtr = 0
        parenPtr = 0
        v2Ptr = 0

        '-----------------------
        'Solve the nest voltage node problem
        'Look for a Voltag Measuement "V("
        Do
            ' Only lowercase "v(" is matched, because IndexOf is case-sensitive, so "V(OUT)"
            ' passes through unchanged. Names inside are replaced by their index in nodeTrans:
            ' with OUT at 2 and GND at 0, "v(OUT,GND)" becomes "v(2,0)".
            ptr = inString.IndexOf("v(")
            If ptr >= 0 Then
                'We found(v( in the input string
                ' Extract everything up to (including the "v(", then apppend it to the output string)
                outString = outString & inString.Substring(0, ptr + 2)
                'Chop off everything in input string through the "v(" that was just read into outstring
                inString = inString.Substring(ptr + 2, inString.Length - (ptr + 2))

                Do
                    commaPtr = inString.IndexOf(",")
                    parenPtr = inString.IndexOf(")")
                    v2Ptr = inString.IndexOf("v(")
                    ' 100000 marks "not found", so a missing token always loses the smaller-index
                    ' comparisons below. This assumes directive text shorter than 100000
                    ' characters.
                    If v2Ptr < 0 Then v2Ptr = 100000
                    'if the contents of the inParens string contains a "v(" operator, then we have a nested "v(" condition
                    If v2Ptr < commaPtr And v2Ptr < parenPtr Then
                        'It is our understanding that spice cannot handle nested v() operators, so we can stop searching
                        commaPtr = -1
                        parenPtr = -1
                    End If
                    If commaPtr >= 0 Or parenPtr >= 0 Then
                        'We found either a comma or a right paren or both in the input string
                        'Find followup nodes separated by commas, and followed by a right paren
                        If commaPtr < 0 Then commaPtr = 100000
                        If parenPtr < 0 Then parenPtr = 100000
                        If parenPtr < commaPtr Then
                            'The node currently being filtered is immediately followed by a paren
                            filterChar = ")"
                            filterString = inString.Substring(0, parenPtr)
                            inString = inString.Substring(parenPtr + 1, inString.Length - (parenPtr + 1))
                            'Kill the pointers to exit the inner loop after the rest of the string has been added to the output file
                            commaPtr = -1
                            parenPtr = -1
                        Else
                            'The node currently being filtered is immediately followed by a comma
                            filterChar = ","
                            filterString = inString.Substring(0, commaPtr)
                            inString = inString.Substring(commaPtr + 1, inString.Length - (commaPtr + 1))

                        End If
                        'At this point we have stared the first comma or the first left paren
                        'Filter for the translated node name
                        x = 0
                        Do
                            If nodeTrans(x) = filterString Then Exit Do
                            ' Unfilled nodeTrans slots are Nothing, which VB compares equal to "",
                            ' so the search stops at the first unused slot. Net numbers must
                            ' therefore run without gaps from 0.
                            If nodeTrans(x) = "" Then Exit Do
                            x = x + 1
                        Loop
                        'If we found the translated string, then replace v(nodename) with v(nodecode)
                        ' A name that is not a net, or a number, is kept as it is.
                        If nodeTrans(x) = filterString Then
                            filterString = CStr(x)
                        End If
                        outString = outString & filterString & filterChar
                    End If
                Loop Until commaPtr < 0 And parenPtr < 0
            Else
                'We did not find a "v(" in the string, so just stick it on the end of the string
                outString = outString & inString
            End If
        Loop Until ptr < 0

        Return outString

    End Function

    Private Sub WritePreamble()
        Dim inString As String
        Dim outFile As StreamWriter

        ' CreateText replaces any existing file, and the later writers append to it.
        outFile = File.CreateText(OutFileButton.Text)

        'First line must be constant in order to satisfy a subsequent Spice limitation
        'Any .ALTER statements must be the first file to follow a ".control" statement
        'in order for Spice to make the alteration(s) correctly
        'Circad schematic files produce second lines that pass demands of tester
        inString = "Title: Simulation of " & SelectSchematicButton.Text
        outFile.WriteLine(inString)
        inString = "* SPICE Netlist Bridge CopyRighted (C) 2003 by Pat R. Sample"
        outFile.WriteLine(inString)
        inString = "*  --> translated from netlist: " & NetlistInSelectButton.Text
        outFile.WriteLine(inString)
        inString = "*  --> written to: " & OutFileButton.Text
        outFile.WriteLine(inString)
        inString = "* "
        outFile.WriteLine(inString)
        inString = "*  This is *Alpha* version software, so please report bugs"
        outFile.WriteLine(inString)
        inString = "*  Cardamom  V0.1                 psample@mail.example"
        outFile.WriteLine(inString)
        inString = ""
        outFile.WriteLine(inString)
        outFile.WriteLine(inString)
        outFile.Close()

        'Messages
        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Netlist Preamble Written" & vbCrLf

    End Sub

    Private Sub WriteIncludes(ByVal spiceComponent() As spiceElement, ByVal totalElements As Integer, ByVal literals As String)

        Dim importedSubCktArray(32) As String
        Dim importedModelArray(32) As String

        Dim i As Integer
        Dim x As Integer
        Dim y As Integer
        Dim inString As String
        Dim outFile As StreamWriter

        outFile = File.AppendText(OutFileButton.Text)

        '-------------------------------------------------------------------------------
        'Filter for unique includes and write them to the output netlist
        'The .INCLUDE statments can appear in the spiceComponent record as either objects with a model or subcircuit property
        'or they can appear as user written strings in a user supplied schematic file

        'Initiaize array counters
        i = 0

        ' Process spiceComponent records containing subcircuits
        For y = 0 To totalElements
            x = 0
            If spiceComponent(y).subcircuit <> "" AndAlso spiceComponent(y).subcircuit.Substring(0, 1) <> " " Then
                ' "Not found" is signalled by x reaching 32; up to 32 distinct names are tracked.
                While spiceComponent(y).subcircuit <> importedSubCktArray(x) And x <= 31
                    x = x + 1
                End While

                spiceComponent(y).subcircuit = spiceComponent(y).subcircuit.TrimStart(" ")
                If spiceComponent(y).subcircuit <> "" And x >= 32 Then
                    'We didn't find the object in the array so add it
                    importedSubCktArray(i) = spiceComponent(y).subcircuit
                    i = i + 1

                    ' Subcircuit "OPAMP1" with folder "C:\Include" writes ".INCLUDE
                    ' C:\Include\OPAMP1.TXT".
                    inString = ".INCLUDE " & SubcktPathButton.Text & "\" & spiceComponent(y).subcircuit & ".TXT"
                    outFile.WriteLine(inString)
                End If
            End If
        Next y

        'Process spiceComponent records containing models
        i = 0
        ' Models use their own list and folder, so the subcircuit list has no effect here.
        For y = 0 To totalElements
            x = 0
            If spiceComponent(y).models <> "" AndAlso spiceComponent(y).models.Substring(0, 1) <> " " Then
                While spiceComponent(y).models <> importedModelArray(x) And x <= 31
                    x = x + 1
                End While
                spiceComponent(y).models = spiceComponent(y).models.TrimStart(" ")
                If spiceComponent(y).models <> "" And x >= 32 Then
                    'We didn't find the object in the array so add it
                    importedModelArray(i) = spiceComponent(y).models
                    i = i + 1
                    inString = ".INCLUDE " & ModelPathButton.Text & "\" & spiceComponent(y).models & ".TXT"
                    outFile.WriteLine(inString)
                End If
            End If
        Next y

        ' Schematic literals go after the includes and before the element lines, ahead of the
        ' control block as the .PARAM note requires.
        inString = vbCrLf & literals & vbCrLf
        outFile.WriteLine(inString)
        inString = " "
        outFile.WriteLine(inString)

        outFile.Close()

        'Message for user
        MessagesRichTextBox.Text = MessagesRichTextBox.Text & ".INCLUDE directives Written" & vbCrLf

    End Sub

    Private Sub WriteNetlist(ByVal spiceComponent() As spiceElement, ByVal totalElements As Integer)

        Dim nodes As String
        Dim x As Integer
        Dim x2 As Integer
        Dim inString As String
        Dim outFile As StreamWriter

        outFile = File.AppendText(OutFileButton.Text)

        ' write the netlist
        For x = 1 To totalElements

            nodes = ""

            'write nodelist
            x2 = 1
            Do
                ' Unused node slots are eight spaces and trim to "", so unconnected pins add no
                ' node.
                spiceComponent(x).nodes(x2) = spiceComponent(x).nodes(x2).TrimStart(" ")
                If spiceComponent(x).nodes(x2) <> "" Then
                    nodes = nodes & " " & spiceComponent(x).nodes(x2)
                End If
                x2 = x2 + 1
            Loop Until x2 > 15

            spiceComponent(x).subcircuit = spiceComponent(x).subcircuit.TrimStart(" ")
            spiceComponent(x).models = spiceComponent(x).models.TrimStart(" ")

            'write refDes
            inString = spiceComponent(x).refDes & " " & nodes & " "

            'write value parameter if exists
            If spiceComponent(x).value <> "" Then
                inString = inString & spiceComponent(x).value & " "
            End If

            'write subckt parameter if exists
            If spiceComponent(x).subcircuit <> "" Then
                inString = inString & spiceComponent(x).subcircuit & " "
            End If

            'write models name if exists
            If spiceComponent(x).models <> "" Then
                inString = inString & spiceComponent(x).models & " "
            End If

            'write add param string if exists
            If spiceComponent(x).addparams <> "" Then
                inString = inString & spiceComponent(x).addparams
            End If

            outFile.WriteLine(inString)

        Next x
        'write .end line
        inString = ".END" & vbCrLf
        ' .END closes the circuit, and the control block is appended after it.
        outFile.WriteLine(inString)
        outFile.Close()

        'Message for user
        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "SPICE Netlist Body Written" & vbCrLf

    End Sub

    Private Sub WriteControlBlock(ByVal controlArray() As String)
        Dim inString As String
        Dim x As Integer = 0
        Dim outFile As StreamWriter

        outFile = File.AppendText(OutFileButton.Text)

        inString = ".control" & vbCrLf
        outFile.WriteLine(inString)
        ' Every slot is visited, so ordinals may leave gaps and the "ERROR !!!!" marker in slot 127
        ' is written too.
        While x <= UBound(controlArray)
            If controlArray(x) <> "" Then
                controlArray(x) = controlArray(x).TrimStart(" ")
            End If
            If controlArray(x) <> "" Then
                inString = controlArray(x)
                outFile.WriteLine(inString)
            End If
            x = x + 1
        End While

        inString = ".endc"
        outFile.WriteLine(inString)
        outFile.Close()

        'Message for user
        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "Control Block Written" & vbCrLf
        MessagesRichTextBox.Text = MessagesRichTextBox.Text & "--->> PROCESSING DONE !!!" & vbCrLf

    End Sub

    Private Sub WriteNodeTranslationFile(ByVal nodeTrans() As String)

        Dim inString As String
        Dim x As Integer
        Dim y As Integer
        Dim count As Integer
        Dim spaceString As String
        Dim adjustment As Integer
        Dim outFile As StreamWriter

        ' Relative path, so the report lands in the current directory, which is where
        ' NodeReportButton reads it.
        outFile = File.CreateText("NodeTran.txt")

        inString = "Cardamom Node Translation File" & vbCrLf & _
                   "Format:  Schematic node ----> Spice node" & vbCrLf
        outFile.WriteLine(inString)
        x = 0
        ' The loop stops at the first empty slot after the current one, so slot 0 (GND) is always
        ' written.
        Do
            spaceString = ""
            count = nodeTrans(x).Length
            'too complicated to do in one line
            'request result produced:  each line must be (x) characters long
            If count < 10 Then
                ' Names shorter than 10 characters are padded to 15 columns, so "VCC" gets 12
                ' spaces. Longer names get 5 spaces, and an empty name gets none.
                adjustment = 15 - count
            Else
                adjustment = 5
            End If
            If count > 0 Then
                For y = 1 To adjustment
                    spaceString = spaceString & " "
                Next y
            End If
            inString = nodeTrans(x) & spaceString & "     ---->     " & x
            outFile.WriteLine(inString)
            x = x + 1
        Loop Until nodeTrans(x) = ""
        outFile.Close()

    End Sub

    Private Sub SaveButtonStatus()
        Dim inString As String
        Dim outFile As StreamWriter

        ' Written in the format Form1_Load parses: a three-letter key, one space, then the value.
        ' Because it is called only at the end of a successful Process, paths chosen without
        ' processing are not remembered.
        outFile = File.CreateText("cardamom.ini")
        inString = "NET " & NetlistInSelectButton.Text
        outFile.WriteLine(inString)
        inString = "SCH " & SelectSchematicButton.Text
        outFile.WriteLine(inString)
        inString = "OUT " & OutFileButton.Text
        outFile.WriteLine(inString)
        inString = "MOD " & ModelPathButton.Text
        outFile.WriteLine(inString)
        inString = "SCK " & SubcktPathButton.Text
        outFile.WriteLine(inString)
        outFile.Close()

    End Sub

End Class
