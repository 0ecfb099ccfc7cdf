' Provides the plug-in's entry point. The CorridorGapFiller command opens a palette that holds the
' gap filler control. C3DFunctions keeps shared references to the active drawing, its Civil
' document and its transaction manager, and that control uses them.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Public Class C3DFunctions
    Public Shared AcadDoc As Document
    Public Shared CivilDoc As Autodesk.Civil.ApplicationServices.CivilDocument
    Public Shared m_tm As Autodesk.AutoCAD.ApplicationServices.TransactionManager
    ''' <summary>
    ''' Refreshes all three shared fields from the currently active document, so callers run it
    ''' before each use. If any step throws, the function falls through and returns False.
    ''' </summary>
    Public Shared Function GetBaseObjects() As Boolean
        Try
            AcadDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            CivilDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
            m_tm = AcadDoc.Database.TransactionManager
            Return True
        Catch ex As Exception

        End Try
    End Function
End Class
Public Class CorridorGapFiller
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication
    ''' <summary>
    ''' The palette set is created once for each application instance and reused by later command
    ''' calls.
    ''' </summary>
    Public myPaletteset As Autodesk.AutoCAD.Windows.PaletteSet
    Public Palette_XtraAssemblies As UCCorridroGapFiller
    Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize
    End Sub
    Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate
    End Sub
    <CommandMethod("CorridorGapFiller")> _
    Public Sub XtraAssemblies()
        Try
            If myPaletteset Is Nothing Then
                ' A fixed Guid lets AutoCAD restore the palette set's saved size and position
                ' across sessions.
                Dim id As New Guid("C8CE3A51-F977-4323-AF50-225B56260891")
                myPaletteset = New Autodesk.AutoCAD.Windows.PaletteSet("Corridor GAP Filler", id)
                Palette_XtraAssemblies = New UCCorridroGapFiller
                myPaletteset.TitleBarLocation = Autodesk.AutoCAD.Windows.PaletteSetTitleBarLocation.Right
                myPaletteset.MinimumSize = New System.Drawing.Size(345, 380)
                myPaletteset.DockEnabled = Autodesk.AutoCAD.Windows.DockSides.None
                myPaletteset.Add("Corridor Gap Filler", Palette_XtraAssemblies)
            End If
            ' Running the command again only shows the existing palette.
            myPaletteset.Visible = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
