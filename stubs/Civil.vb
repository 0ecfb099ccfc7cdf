' Stand-in of the CAD host's civil API: the corridors of the drawing held by the AutoCAD stand-in,
' with only what the plug-in calls.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.Autodesk.Civil.ApplicationServices
    Public Class CivilApplication
        ''' <summary>The civil document of the active drawing.</summary>
        Public Shared ReadOnly Property ActiveDocument As CivilDocument
            Get
                Return New CivilDocument With {.Database = AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database}
            End Get
        End Property
    End Class

    Public Class CivilDocument
        Friend Database As Database

        ''' <summary>The ids of the drawing's corridors, in drawing order.</summary>
        Public ReadOnly Property CorridorCollection As IEnumerable(Of ObjectId)
            Get
                Return Database.Objects.OfType(Of DatabaseServices.Corridor).Select(Function(c) New ObjectId With {.Target = c}).ToList()
            End Get
        End Property
    End Class
End Namespace

Namespace Global.Autodesk.Civil.DatabaseServices
    Public Class Corridor
        Inherits DBObject
        Public Property Name As String
        Public ReadOnly Property Baselines As New List(Of Baseline)

        ''' <summary>Shows the corridor as rebuilt: its name, then each region with its stations.</summary>
        Public Sub Rebuild()
            Console.WriteLine(Name)
            For Each br In Baselines.SelectMany(Function(bl) bl.BaselineRegions)
                Console.WriteLine(FormattableString.Invariant($"  {br.StartStation}-{br.EndStation}:") &
                                  String.Concat(br.Stations.Select(Function(s) FormattableString.Invariant($" {s.Key} ({s.Value})"))))
            Next
        End Sub

        Friend Overrides Function Snapshot() As Action
            Dim counts = Baselines.SelectMany(Function(bl) bl.BaselineRegions).ToDictionary(Function(br) br, Function(br) br.Stations.Count)
            Return Sub()
                       For Each kept In counts
                           kept.Key.Stations.RemoveRange(kept.Value, kept.Key.Stations.Count - kept.Value)
                       Next
                   End Sub
        End Function
    End Class

    Public Class Baseline
        Public ReadOnly Property BaselineRegions As New List(Of BaselineRegion)
    End Class

    Public Class BaselineRegion
        Public Property StartStation As Double
        Friend EndStation As Double
        Friend ReadOnly Stations As New List(Of KeyValuePair(Of Double, String))

        ''' <summary>Adds a station with its description; it must lie within the region.</summary>
        Public Sub AddStation(station As Double, description As String)
            If station < StartStation OrElse station > EndStation Then
                Throw New AutoCAD.Runtime.Exception(FormattableString.Invariant($"Station {station} lies outside the region {StartStation}-{EndStation}."))
            End If
            Stations.Add(New KeyValuePair(Of Double, String)(station, description))
        End Sub
    End Class
End Namespace
