Imports System.Text

Public Class ProcessTests

    ''' <summary>
    ''' Components are listed as name, type and value, and nodes as component-pin references; a line
    ''' with a blank name continues the node above, so Q1-C and X3-6 belong to OUT.
    ''' </summary>
    Private Shared ReadOnly Netlist As String = String.Join(vbCrLf, {
        "SCHEMATIC NETLIST   amp.sch",
        "--- PARAMETERS ---",
        "R1             RESISTOR                   10K",
        "C1             CAPACITOR                  4.7" & ChrW(&HE6) & "F",
        "Q1             NPN                        2N2222",
        "X3             OPAMP                      OPAMP1",
        "X4             OPAMP                      OPAMP1",
        "--- NAME ---   --- CONNECTIONS ---",
        "VCC            R1-1 X3-7",
        "OUT            R1-2 C1-1",
        "               Q1-C X3-6",
        "GND            C1-2 Q1-E",
        "IN             Q1-B X3-3",
        "END OF FILE", ""})

    ''' <summary>
    ''' The .ADDP on R1 still applies after a leading word, while R9 is not a part and adds nothing;
    ''' .CONTROL lines are written in ordinal order.
    ''' </summary>
    Private Shared ReadOnly Schematic As String() = {
        "note .ADDP R1 TC=0.01",
        ".ADDP R9 TC=1",
        ".CONTROL 2 plot v(OUT,IN)",
        ".CONTROL 1 tran 1n 1u",
        ".OPTIONS RELTOL=1e-4",
        ".PARAM gain=10",
        ".INCLUDE extra.lib"}

    ''' <summary>
    ''' The buttons are filled directly rather than through the pickers, and the caller must dispose
    ''' the returned form; an empty array gives an empty schematic.
    ''' </summary>
    Private Shared Function Run(folder As String, netlistText As String, Optional schematicLines As String() = Nothing) As Form1
        ' Code page 28591 writes each character as one byte, including the non-ASCII unit
        ' character in C1's value.
        File.WriteAllText(Path.Combine(folder, "amp.net"), netlistText, Encoding.GetEncoding(28591))
        File.WriteAllLines(Path.Combine(folder, "amp.sch"), If(schematicLines, Schematic))
        Dim form As New Form1()
        form.Show()
        form.NetlistInSelectButton.Text = Path.Combine(folder, "amp.net")
        form.SelectSchematicButton.Text = Path.Combine(folder, "amp.sch")
        form.OutFileButton.Text = Path.Combine(folder, "amp.cir")
        form.ModelPathButton.Text = "C:\Models"
        form.SubcktPathButton.Text = "C:\Include"
        form.ProcessButton.PerformClick()
        Return form
    End Function

    <Fact>
    Public Sub ProcessWritesTheSpiceNetlistNodeTranslationAndIni()
        Dim folder As String = NewFolder()
        RunIn(folder,
            Sub()
                Using form As Form1 = Run(folder, Netlist)
                    Assert.EndsWith("--->> PROCESSING DONE !!!" & vbLf, form.MessagesRichTextBox.Text.Replace(vbCr, ""))
                End Using
                ' Index 0 is the title; Skip(7) passes over the six following lines, which are
                ' left unchecked.
                Dim written As String() = File.ReadAllLines(Path.Combine(folder, "amp.cir")).Select(Function(l) l.TrimEnd()).Where(Function(l) l <> "").ToArray()
                ' With VCC 1, OUT 2 and IN 3, Q1's collector, base and emitter give 2 3 0, X3's
                ' pins 3, 6 and 7 give 3 2 1, X4 keeps only its model, and v(OUT,IN) becomes
                ' v(2,3).
                Assert.Equal("Title: Simulation of " & Path.Combine(folder, "amp.sch"), written(0))
                ' X3 and X4 share one .INCLUDE.
                Assert.Equal({
                    ".INCLUDE C:\Include\OPAMP1.TXT",
                    ".INCLUDE C:\Models\2N2222.TXT",
                    ".OPTIONS RELTOL=1e-4",
                    ".PARAM gain=10",
                    ".INCLUDE extra.lib",
                    "R1  1 2 10K  TC=0.01",
                    "C1  2 0 4.7uF",
                    "Q1  2 3 0 2N2222",
                    "X3  3 2 1 OPAMP1",
                    "X4  OPAMP1",
                    ".END",
                    ".control",
                    "tran 1n 1u",
                    "plot v(2,3)",
                    ".endc"}, written.Skip(7))
                ' GND takes 0 and the first line, the rest count up from 1 in netlist order, and
                ' each name is padded to 15 characters.
                Assert.Equal({
                    "Cardamom Node Translation File",
                    "Format:  Schematic node ----> Spice node",
                    "",
                    "GND" & Space(12) & "     ---->     0",
                    "VCC" & Space(12) & "     ---->     1",
                    "OUT" & Space(12) & "     ---->     2",
                    "IN" & Space(13) & "     ---->     3"}, File.ReadAllLines("NodeTran.txt"))
                ' Each of the five button texts is saved after a three-letter key.
                Assert.Equal({
                    "NET " & Path.Combine(folder, "amp.net"),
                    "SCH " & Path.Combine(folder, "amp.sch"),
                    "OUT " & Path.Combine(folder, "amp.cir"),
                    "MOD C:\Models",
                    "SCK C:\Include"}, File.ReadAllLines("cardamom.ini"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ProcessReadsShortLinesFetPinsUnknownPinsAndALastLineWithoutBreak()
        Dim folder As String = NewFolder()
        ' L1 has no type or value, IN takes its pins from the continuation line, R9 is not a part,
        ' J1-X is not a pin, and the last line has no break.
        Dim netlist As String = String.Join(vbCrLf, {
            "--- PARAMETERS ---",
            "R1             RESISTOR                   10K",
            "L1",
            "J1             NJF                        2N3819",
            "--- NAME ---   --- CONNECTIONS ---",
            "VCC            R1-1 J1-D",
            "IN",
            "               J1-G L1-1 R9-1",
            "GND            J1-S L1-2 R1-2 J1-X",
            "END OF FILE"})
        RunIn(folder,
            Sub()
                Run(folder, netlist, {}).Dispose()
                Dim written As String() = File.ReadAllLines(Path.Combine(folder, "amp.cir")).Select(Function(l) l.TrimEnd()).ToArray()
                ' R1 ends on GND, giving 1 0, and J1's drain, gate and source give 1 2 0.
                Assert.Equal({"R1  1 0 10K", "L1  2 0", "J1  1 2 0 2N3819", ".END"}, written.SkipWhile(Function(l) Not l.StartsWith("R1")).Take(4))
                ' IN is numbered after GND and VCC, even though its own line lists no pins.
                Assert.Equal("IN" & Space(13) & "     ---->     2", File.ReadAllLines("NodeTran.txt").Last())
            End Sub)
    End Sub

    <Fact>
    Public Sub ProcessReportsAMissingSchematicOrNetlist()
        Dim folder As String = NewFolder()
        RunIn(folder,
            Sub()
                Using form As Form1 = Run(folder, Netlist)
                    ' Process still writes the netlist when the schematic is missing, only without
                    ' the .ADDP text.
                    File.Delete(Path.Combine(folder, "amp.sch"))
                    form.ProcessButton.PerformClick()
                    Assert.Contains("Schematic File not found", form.MessagesRichTextBox.Text)
                    Dim written As String = File.ReadAllText(Path.Combine(folder, "amp.cir"))
                    Assert.Contains("R1  1 2 10K", written)
                    Assert.DoesNotContain("TC=0.01", written)
                    File.Delete(Path.Combine(folder, "amp.net"))
                    ' The output is deleted first, so its absence proves a missing netlist writes
                    ' nothing.
                    File.Delete(Path.Combine(folder, "amp.cir"))
                    form.ProcessButton.PerformClick()
                    Assert.Contains("Circad Netlist not found", form.MessagesRichTextBox.Text)
                    Assert.False(File.Exists(Path.Combine(folder, "amp.cir")))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ControlWithoutOrdinalIsReportedAndMarked()
        Dim folder As String = NewFolder()
        RunIn(folder,
            Sub()
                Dim warned As Boolean = False
                WhenDialogOpens(
                    Sub(dialog)
                        warned = True
                        CType(dialog.AcceptButton, Button).PerformClick()
                    End Sub)
                ' The non-numeric ordinal raises the dialog; inside v() node names are translated,
                ' while NOPE and the plain 2 stay as they are.
                Run(folder, Netlist, {".CONTROL one print v(OUT)", ".CONTROL 1 tran 1n 1u", ".CONTROL 6 plot v(VCC) v(NOPE,OUT) v(2)"}).Dispose()
                Answered()
                Assert.True(warned)
                ' Ordinals may leave gaps; the marker sits in the last slot.
                Dim written As String() = File.ReadAllLines(Path.Combine(folder, "amp.cir"))
                Assert.Equal({".control", "", "tran 1n 1u", "plot v(1) v(NOPE,2) v(2)", "ERROR !!!!", ".endc"}, written.SkipWhile(Function(l) l <> ".control"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ProcessWritesNothingForANetlistWithoutComponents()
        Dim folder As String = NewFolder()
        Dim empty As String = String.Join(vbCrLf, {"--- PARAMETERS ---", "--- NAME ---   --- CONNECTIONS ---", "END OF FILE", ""})
        RunIn(folder,
            Sub()
                Run(folder, empty).Dispose()
                ' With no components, none of the three files is written.
                Assert.False(File.Exists(Path.Combine(folder, "amp.cir")))
                Assert.False(File.Exists("NodeTran.txt"))
                Assert.False(File.Exists("cardamom.ini"))
            End Sub)
    End Sub

End Class
