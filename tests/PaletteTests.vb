Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows
Imports CorridorGapFiller
Imports Xunit

''' <summary>
''' The plug-in as the host joins it: a drawing opened as the active document, the command creating
''' the palette, and the control's own combo box, text box and button.
''' </summary>
Public Class PaletteTests
    ''' <summary>
    ''' Main Road has two baselines, with regions 0-100 and 100-250, then 0-80; Side Road's
    ''' 10-10.005 is shorter than 0.01, so start plus 0.01 would fall past its end.
    ''' </summary>
    Private Const TwoCorridors = "Main Road" & vbLf & "0-100 100-250" & vbLf & "0-80" & vbLf & vbLf & "Side Road" & vbLf & "10-10.005 0-50"
    Private Const Complete = "Corridor Gap filler - Insertion complete"

    Private Shared Function WriteDrawing(text As String) As String
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    Private Shared Function OpenPalette(drawing As String) As Control
        ' Open replaces the active document, so the palette reads its corridors from the drawing
        ' just written.
        Core.Application.DocumentManager.Open(WriteDrawing(drawing))
        ' Runs the command straight on a new instance, with no host.
        Dim plugin As New CorridorGapFiller.CorridorGapFiller
        plugin.XtraAssemblies()
        Return plugin.Palette_XtraAssemblies
    End Function

    ''' <summary>
    ''' Chooses the corridor, types the distance and clicks Add Assemblies, closing the message box
    ''' that opens. Returns the box's caption, if any, then the lines that the rebuilds printed.
    ''' </summary>
    Private Shared Function AddAssemblies(palette As Control, corridor As String, distance As String) As String()
        CType(palette.Controls("CBO_Corridor"), ComboBox).SelectedItem = corridor
        palette.Controls("TXT_InsertValue").Text = distance
        Dim caption As String = Nothing
        Dim printed As New StringWriter, console = System.Console.Out
        ' The box blocks PerformClick in its own message loop, and the timer's ticks run inside
        ' that loop, so it can close the box; without it the click would not return.
        Using closer As New Timer With {.Interval = 100, .Enabled = True}
            AddHandler closer.Tick, Sub()
                                        ' If no modal form opens, caption stays Nothing and still
                                        ' leads the result.
                                        Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                                        If box Is Nothing Then Return
                                        caption = box.Text
                                        box.Close()
                                    End Sub
            ' Rebuild writes to the console, so only output between these two calls is captured.
            System.Console.SetOut(printed)
            CType(palette.Controls("BTN_Add"), Button).PerformClick()
            System.Console.SetOut(console)
        End Using
        Return {caption}.Concat(printed.ToString().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)).ToArray()
    End Function

    <Fact>
    Public Sub LoadListsAllCorridorsThenEachCorridorAndTheDefaultDistance()
        Dim palette = OpenPalette(TwoCorridors)
        Assert.Equal({"All Corridors", "Main Road", "Side Road"}, CType(palette.Controls("CBO_Corridor"), ComboBox).Items.Cast(Of String)())
        Assert.Equal("0.01", palette.Controls("TXT_InsertValue").Text)
    End Sub

    <Fact>
    Public Sub AllCorridorsGetAStationInEveryRegionThatIsLongEnough()
        ' Each station is region start plus 0.01, so 100-250 gets 100.01; 10.01 lies past 10.005,
        ' so that region stays empty yet the run completes.
        Assert.Equal({Complete,
                      "Main Road", "  0-100: 0.01 (Corridor Gap Filler)", "  100-250: 100.01 (Corridor Gap Filler)", "  0-80: 0.01 (Corridor Gap Filler)",
                      "Side Road", "  10-10.005:", "  0-50: 0.01 (Corridor Gap Filler)"},
                     AddAssemblies(OpenPalette(TwoCorridors), "All Corridors", "0.01"))
    End Sub

    <Fact>
    Public Sub OneCorridorChangesOnlyTheFirstOfItsNameAndKeepsNoStationWhenARegionFails()
        ' Two corridors share the name Main Road; choosing it changes only the first, 0-100.
        Dim palette = OpenPalette("Main Road" & vbLf & "0-100" & vbLf & vbLf & "Side Road" & vbLf & "0-50" & vbLf & vbLf & "Main Road" & vbLf & "0-30")
        Assert.Equal({Complete, "Main Road", "  0-100: 0.01 (Corridor Gap Filler)"}, AddAssemblies(palette, "Main Road", "0.01"))
        ' Stations from the first run stay, so the first Main Road holds 0.01 then 5, in insertion
        ' order.
        Assert.Equal({Complete, "Main Road", "  0-100: 0.01 (Corridor Gap Filler) 5 (Corridor Gap Filler)", "Side Road", "  0-50: 5 (Corridor Gap Filler)", "Main Road", "  0-30: 5 (Corridor Gap Filler)"},
                     AddAssemblies(palette, "All Corridors", "5"))

        ' The second region is 0.005 long; chosen alone, the corridor fails and prints nothing,
        ' and the next run shows 0-100 with one 0.01, so the failed run kept none.
        palette = OpenPalette("Main Road" & vbLf & "0-100 100-100.005")
        Assert.Equal({"Corridor Gap filler - Insertion failed"}, AddAssemblies(palette, "Main Road", "0.01"))
        Assert.Equal({Complete, "Main Road", "  0-100: 0.01 (Corridor Gap Filler)", "  100-100.005:"}, AddAssemblies(palette, "All Corridors", "0.01"))
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("abc")>
    Public Sub NonNumericDistanceWarnsSelectsTheTextAndAddsNothing(distance As String)
        Dim palette = OpenPalette(TwoCorridors)
        ' The warning is the only output, with no rebuild lines.
        Assert.Equal({"Invalid input!!"}, AddAssemblies(palette, "All Corridors", distance))
        Dim box = CType(palette.Controls("TXT_InsertValue"), TextBox)
        Assert.Equal(distance, box.SelectedText)
    End Sub

    <Fact>
    Public Sub HostCommandLineShowsTheSamePaletteSetOnEveryRun()
        ' The host loads the plug-in from its file, collects its commands and initializes its
        ' applications.
        Dim program As New Host.Host(WriteDrawing(TwoCorridors), GetType(UCCorridroGapFiller).Assembly.Location)
        program.Show()
        ' Palette sets already open are set aside, so the one a run shows can be singled out.
        Dim before = Application.OpenForms.OfType(Of PaletteSet)().ToList()
        Dim run = Function()
                      program.Controls("CommandLine").Text = "CorridorGapFiller"
                      CType(program.Controls("EnterButton"), Button).PerformClick()
                      Dim shown = Application.OpenForms.OfType(Of PaletteSet)().Except(before).Single()
                      Assert.True(shown.Visible)
                      Return shown
                  End Function
        Dim paletteSet = run()
        ' Nested children are searched, as the control sits in a tab page of the set.
        Dim control = Assert.IsType(Of UCCorridroGapFiller)(paletteSet.Controls.Find("UCXtraAssemblies", True).Single())
        Assert.Equal("Corridor GAP Filler", paletteSet.Text)
        Assert.Equal({"All Corridors", "Main Road", "Side Road"}, CType(control.Controls("CBO_Corridor"), ComboBox).Items.Cast(Of String)())
        ' Close from code arrives as UserClosing, so the set cancels it and hides.
        paletteSet.Close()
        Assert.False(paletteSet.Visible)
        ' The host keeps one instance of the command's class, and the second run shows the same
        ' set with the same control.
        Assert.Same(paletteSet, run())
        Assert.Same(control, paletteSet.Controls.Find("UCXtraAssemblies", True).Single())
    End Sub
End Class
