' Stand-in of the CAD host's .NET API (application, database, runtime and palettes): it holds one
' drawing in memory, opened from a plain text file, and offers only what the plug-in calls.
Imports Autodesk.Civil.DatabaseServices

Namespace Global.Autodesk.AutoCAD.Runtime
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    ''' <summary>Marks a method as the command typed under GlobalName.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

    Public Class Exception
        Inherits System.Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace

Namespace Global.Autodesk.AutoCAD.ApplicationServices.Core
    Public Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
    End Class
End Namespace

Namespace Global.Autodesk.AutoCAD.ApplicationServices
    Public Class DocumentCollection
        Public Property MdiActiveDocument As Document

        ''' <summary>
        ''' Opens a drawing and makes it the active document. The file holds a block per corridor,
        ''' blocks separated by a blank line: the corridor's name, then a line per baseline with its
        ''' regions as start-end stations, such as "0-100 100-250".
        ''' </summary>
        Public Function Open(fileName As String) As Document
            Dim db As New DatabaseServices.Database
            For Each block In IO.File.ReadAllText(fileName).Replace(vbCr, "").Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim lines = block.Trim(vbLf(0)).Split(vbLf(0))
                Dim corr As New Corridor With {.Name = lines(0)}
                For Each line In lines.Skip(1)
                    Dim bl As New Baseline
                    For Each region In line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim ends = region.Split("-"c).Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()
                        bl.BaselineRegions.Add(New BaselineRegion With {.StartStation = ends(0), .EndStation = ends(1)})
                    Next
                    corr.Baselines.Add(bl)
                Next
                db.Objects.Add(corr)
            Next
            MdiActiveDocument = New Document With {.Database = db}
            Return MdiActiveDocument
        End Function
    End Class

    Public Class Document
        Public Property Database As DatabaseServices.Database

        ''' <summary>A drawing held by one program has no other writer to lock out.</summary>
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock
        End Function
    End Class

    Public Class DocumentLock
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TransactionManager
        Private Top As DatabaseServices.Transaction

        Public Function StartTransaction() As DatabaseServices.Transaction
            Top = New DatabaseServices.Transaction
            Return Top
        End Function

        Public Function GetObject(id As DatabaseServices.ObjectId, mode As DatabaseServices.OpenMode) As DatabaseServices.DBObject
            id.Target.OpenedIn = Top
            Return id.Target
        End Function
    End Class
End Namespace

Namespace Global.Autodesk.AutoCAD.DatabaseServices
    Public Enum OpenMode
        ForRead
    End Enum

    Public Structure ObjectId
        Friend Target As DBObject
    End Structure

    Public Class Database
        Friend ReadOnly Objects As New List(Of DBObject)
        Public ReadOnly Property TransactionManager As New ApplicationServices.TransactionManager
    End Class

    Public MustInherit Class DBObject
        Friend OpenedIn As Transaction

        ''' <summary>Opens the object for write: its transaction keeps its state, to undo unless committed.</summary>
        Public Sub UpgradeOpen()
            OpenedIn.Undo.Add(Snapshot())
        End Sub

        ''' <summary>Returns what restores the object to its present state.</summary>
        Friend MustOverride Function Snapshot() As Action
    End Class

    Public Class Transaction
        Implements IDisposable
        Friend ReadOnly Undo As New List(Of Action)
        Private Committed As Boolean

        Public Sub Commit()
            Committed = True
        End Sub

        ''' <summary>Ends the transaction; uncommitted, it undoes what was changed in it, latest first.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Committed Then Undo.AsEnumerable().Reverse().ToList().ForEach(Sub(restore) restore())
        End Sub
    End Class
End Namespace

Namespace Global.Autodesk.AutoCAD.Windows
    Public Enum PaletteSetTitleBarLocation
        Right
    End Enum

    Public Enum DockSides
        None
    End Enum

    ''' <summary>A floating window of tabbed palettes; closing it only hides it, to show again later.</summary>
    Public Class PaletteSet
        Inherits Form
        Private ReadOnly Tabs As New TabControl With {.Dock = DockStyle.Fill}
        Public Property TitleBarLocation As PaletteSetTitleBarLocation
        Public Property DockEnabled As DockSides

        Public Sub New(name As String, id As Guid)
            Text = name
            Controls.Add(Tabs)
        End Sub

        Public Sub Add(name As String, control As Control)
            Dim page As New TabPage(name) With {.AutoScroll = True}
            page.Controls.Add(control)
            Tabs.TabPages.Add(page)
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            e.Cancel = e.CloseReason = CloseReason.UserClosing
            If e.Cancel Then Hide()
            MyBase.OnFormClosing(e)
        End Sub
    End Class
End Namespace
