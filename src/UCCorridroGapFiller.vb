' Implements a palette control that adds one extra station to each baseline region of a chosen
' corridor, or of all corridors, and then rebuilds them. On load it fills the corridor list and a
' default offset. The Add button checks the offset, refreshes the shared document objects through
' C3DFunctions, adds the stations in one locked transaction and rebuilds the corridors in a second
' one. Each new station is the region's start station plus the offset, so a station sits just past
' every region start.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class UCCorridroGapFiller

    Private Sub BTN_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Add.Click
        Try
            Dim corr As Corridor
            ' Both insertion and rebuild are skipped when the offset is not numeric, since the
            ' validator has already told the user and selected the text.
            If ControleerNumerischVeld(TXT_InsertValue) Then
                If C3DFunctions.GetBaseObjects() Then
                    ' The document lock is needed because the palette changes the drawing outside
                    ' a command context. The single transaction groups every added station so that
                    ' one commit applies them together.
                    Using doclock As DocumentLock = C3DFunctions.AcadDoc.LockDocument, tr As Transaction = C3DFunctions.m_tm.StartTransaction
                        'InsertRegionAtSpecifiedStation

                        If (CBO_Corridor.SelectedItem = "All Corridors") Then
                            Try
                                For Each id As ObjectId In C3DFunctions.CivilDoc.CorridorCollection
                                    corr = C3DFunctions.m_tm.GetObject(id, OpenMode.ForRead)
                                    If Not corr Is Nothing Then
                                        ' Upgrading in place reuses the object already opened for
                                        ' read instead of opening it a second time for write.
                                        corr.UpgradeOpen()
                                        For Each bl As Baseline In corr.Baselines
                                            For Each br As BaselineRegion In bl.BaselineRegions
                                                ' Errors from a single region are swallowed here, so
                                                ' one failing AddStation does not stop the remaining
                                                ' regions or corridors.
                                                Try
                                                    ' Example: a region starting at station 250 with the
                                                    ' default offset 0.01 gets a new station at 250.01.
                                                    Dim startstation As Double = br.StartStation + CDbl(TXT_InsertValue.Text)
                                                    br.AddStation(startstation, "Corridor Gap Filler")
                                                Catch ex As Exception
                                                End Try
                                            Next
                                        Next
                                    End If
                                Next
                                tr.Commit()
                            Catch ex As Exception
                            End Try
                        Else
                            Try
                                For Each id As ObjectId In C3DFunctions.CivilDoc.CorridorCollection
                                    corr = C3DFunctions.m_tm.GetObject(id, OpenMode.ForRead)
                                    ' Only the first corridor whose name matches the selection is
                                    ' changed, because Exit For ends the search after it.
                                    If corr.Name = CBO_Corridor.SelectedItem Then
                                        corr.UpgradeOpen()
                                        For Each bl As Baseline In corr.Baselines
                                            For Each br As BaselineRegion In bl.BaselineRegions
                                                Dim startstation As Double = br.StartStation + CDbl(TXT_InsertValue.Text)
                                                br.AddStation(startstation, "Corridor Gap Filler")
                                            Next
                                        Next
                                        Exit For
                                    End If
                                Next
                                tr.Commit()
                            Catch ex As Exception
                                ' Any failure in this branch leaves the transaction uncommitted,
                                ' so disposing it discards all stations added so far. Exit Sub
                                ' then skips the rebuild.
                                MsgBox("An error occurred while adding the extra assemblies: " & ex.Message, MsgBoxStyle.Exclamation, "Corridor Gap filler - Insertion failed")
                                Exit Sub
                            End Try
                        End If
                    End Using
                End If

                ' Rebuilding uses its own transaction and starts only after the insert transaction
                ' has committed.
                Try
                    Using doclock As DocumentLock = C3DFunctions.AcadDoc.LockDocument, tr As Transaction = C3DFunctions.m_tm.StartTransaction
                        'rebuild corridor
                        For Each id As ObjectId In C3DFunctions.CivilDoc.CorridorCollection
                            corr = C3DFunctions.m_tm.GetObject(id, OpenMode.ForRead)
                            ' The selection is checked for each corridor. With All Corridors every
                            ' corridor is rebuilt; otherwise only the first corridor with a
                            ' matching name is rebuilt.
                            If (CBO_Corridor.SelectedItem = "All Corridors") Then
                                corr.UpgradeOpen()
                                corr.Rebuild()
                            Else
                                If corr.Name = CBO_Corridor.SelectedItem Then
                                    corr.UpgradeOpen()
                                    corr.Rebuild()
                                    Exit For
                                End If
                            End If

                        Next
                        tr.Commit()
                    End Using
                    MsgBox("The extra assemblies are added to the selected corridor(s)", MsgBoxStyle.Information, "Corridor Gap filler - Insertion complete")
                Catch ex As Exception
                    MsgBox("An error occurred while rebuilding the corridor(s): " & ex.Message, MsgBoxStyle.Exclamation, "Corridor Gap filler - Rebuild failed")
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub
    Function ControleerNumerischVeld(ByVal tekstveld As Windows.Forms.TextBox) As Boolean
        ' IsNumeric accepts any text Visual Basic can convert to a number, and the later CDbl
        ' calls depend on that check.
        If Not IsNumeric(tekstveld.Text) Then
            MsgBox("This field requires a numeric value", vbInformation, "Invalid input!!")
            tekstveld.Focus()
            ' Selecting the whole entry lets the user type over the invalid value directly.
            tekstveld.SelectionStart = 0
            tekstveld.SelectionLength = Len(tekstveld.Text)
            Return False
        Else
            Return True
        End If
    End Function
    Private Sub UCXtraAssemblies_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 0.01 is the default offset placed past each region start.
        TXT_InsertValue.Text = "0.01"
        Try
            If C3DFunctions.GetBaseObjects() Then
                CBO_Corridor.Items.Clear()
                ' All Corridors is always the first entry, and the Add and rebuild code test for
                ' this exact text.
                CBO_Corridor.Items.Add("All Corridors")
                ' The transaction is only read from and never committed. Corridor names are listed
                ' in collection order after the All Corridors entry.
                Using tr As Transaction = C3DFunctions.m_tm.StartTransaction
                    Dim corr As Corridor
                    For Each id As ObjectId In C3DFunctions.CivilDoc.CorridorCollection
                        corr = C3DFunctions.m_tm.GetObject(id, OpenMode.ForRead)
                        CBO_Corridor.Items.Add(corr.Name)
                    Next

                End Using
            End If

        Catch ex As Exception
            MsgBox("An error occured while reading the corridor information")
        End Try
    End Sub
End Class
