' Stand-in for the GMap.NET map control library (GMap.NET.Core and GMap.NET.WindowsForms), which
' no package registry here serves. It holds only the types and members that FenteTia and SelviBex use.
Imports System.Collections.ObjectModel

Namespace GMap.NET

    ''' <summary>
    ''' A latitude/longitude pair that compares by value. The default value (0, 0) is what Nothing
    ''' gives, so "p <> Nothing" tells a found position from none.
    ''' </summary>
    <Serializable()> Public Structure PointLatLng
        Public Lat As Double
        Public Lng As Double
        Public Sub New(ByVal Lat As Double, ByVal Lng As Double)
            Me.Lat = Lat
            Me.Lng = Lng
        End Sub
        Public Shared Operator =(ByVal a As PointLatLng, ByVal b As PointLatLng) As Boolean
            Return a.Lat = b.Lat AndAlso a.Lng = b.Lng
        End Operator
        Public Shared Operator <>(ByVal a As PointLatLng, ByVal b As PointLatLng) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is PointLatLng AndAlso Me = CType(obj, PointLatLng)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return Lat.GetHashCode() Xor (Lng.GetHashCode() * 31)
        End Function
    End Structure

    Public Enum AccessMode
        ServerAndCache
    End Enum

    Public Enum MouseWheelZoomType
        MousePositionAndCenter
    End Enum

    Public Class Singleton(Of T As New)
        Public Shared ReadOnly Instance As New T
    End Class

    ''' <summary>Map-wide settings. Mode says where tiles would come from; no tiles are fetched here.</summary>
    Public Class GMaps
        Public Mode As AccessMode
        Public Shared ReadOnly Property Instance As GMaps
            Get
                Return Singleton(Of GMaps).Instance
            End Get
        End Property
    End Class

End Namespace

Namespace GMap.NET.MapProviders

    Public MustInherit Class GMapProvider
        ''' <summary>Shared by every provider.</summary>
        Public Shared WebProxy As System.Net.IWebProxy
    End Class
    Public Class GoogleMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleMapProvider
    End Class
    Public Class GoogleSatelliteMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleSatelliteMapProvider
    End Class
    Public Class GoogleHybridMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleHybridMapProvider
    End Class
    Public Class BingMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingMapProvider
    End Class
    Public Class BingSatelliteMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingSatelliteMapProvider
    End Class
    Public Class BingHybridMapProvider : Inherits GMapProvider
        Public Shared ReadOnly Instance As New BingHybridMapProvider
    End Class

End Namespace

Namespace GMap.NET.WindowsForms.ToolTips

    Public Class GMapToolTip
        Public Fill As Brush = Brushes.White
        Public Foreground As Brush = Brushes.Black
        Public Stroke As Pen = Pens.Black
        Public TextPadding As Size = New Size(10, 10)
    End Class

End Namespace

Namespace GMap.NET.WindowsForms.Markers

    Public Enum GMarkerGoogleType
        green_pushpin
        red_small
    End Enum

    Public Class GMarkerGoogle : Inherits GMapMarker
        Public Sub New(ByVal Position As PointLatLng, ByVal Bitmap As Bitmap)
            MyBase.New(Position)
            Me.Bitmap = Bitmap
        End Sub
        Public Sub New(ByVal Position As PointLatLng, ByVal Type As GMarkerGoogleType)
            MyBase.New(Position)
        End Sub
    End Class

End Namespace

Namespace GMap.NET.WindowsForms

    Public Enum HelperLineOptions
        DontShow
    End Enum

    Public Enum ScaleModes
        [Integer]
    End Enum

    Public MustInherit Class GMapMarker
        Protected Sub New(ByVal Position As PointLatLng)
            Me.Position = Position
        End Sub
        Public Property Position As PointLatLng
        Public Property Bitmap As Bitmap
        Public Property ToolTipText As String
        Public Property IsVisible As Boolean = True
        Public ReadOnly ToolTip As New ToolTips.GMapToolTip
        Public Tag As Object
    End Class

    <Serializable()> Public Class GMapPolygon
        Public Name As String
        Public ReadOnly Points As List(Of PointLatLng)
        <NonSerialized()> Public Fill As Brush
        <NonSerialized()> Public Stroke As Pen
        Public IsHitTestVisible As Boolean
        Public Sub New(ByVal Points As List(Of PointLatLng), ByVal Name As String)
            Me.Points = New List(Of PointLatLng)(Points)
            Me.Name = Name
        End Sub
        Public Function IsInside(ByVal p As PointLatLng) As Boolean
            Return False
        End Function
    End Class

    Public Class GMapRoute
        Public Name As String
        Public ReadOnly Points As List(Of PointLatLng)
        Public Stroke As New Pen(Color.Blue, 3)
        Public Sub New(ByVal Points As List(Of PointLatLng), ByVal Name As String)
            Me.Points = New List(Of PointLatLng)(Points)
            Me.Name = Name
        End Sub
    End Class

    Public Class GMapOverlay
        Public Id As String
        Public ReadOnly Markers As New ObservableCollection(Of GMapMarker)
        Public ReadOnly Polygons As New ObservableCollection(Of GMapPolygon)
        Public ReadOnly Routes As New ObservableCollection(Of GMapRoute)
        Public Property Control As GMapControl
        Public Sub New(ByVal Id As String)
            Me.Id = Id
        End Sub
        Public Sub Clear()
            Markers.Clear()
            Polygons.Clear()
            Routes.Clear()
        End Sub
    End Class

    Public Class GMapControl : Inherits Control
        Public Event OnMarkerClick(ByVal item As GMapMarker, ByVal e As MouseEventArgs)
        Public Event OnPolygonClick(ByVal item As GMapPolygon, ByVal e As MouseEventArgs)
        Public Event OnMapDrag()
        Public Event OnMapZoomChanged()
        Public ReadOnly Overlays As New ObservableCollection(Of GMapOverlay)
        Public Property MapProvider As MapProviders.GMapProvider
        Public Property Position As PointLatLng
        Public Property Zoom As Double
        Public Property MinZoom As Integer
        Public Property MaxZoom As Integer
        Public Property Bearing As Single
        Public Property EmptyTileColor As Color = Color.Navy
        Public Property CanDragMap As Boolean = True
        Public Property MarkersEnabled As Boolean = True
        Public Property PolygonsEnabled As Boolean = True
        Public Property RoutesEnabled As Boolean = True
        Public Property MouseWheelZoomEnabled As Boolean = True
        Public Property MouseWheelZoomType As MouseWheelZoomType
        Public Property IgnoreMarkerOnMouseWheel As Boolean
        Public Property ShowCenter As Boolean = True
        Public Property GrayScaleMode As Boolean
        Public Property NegativeMode As Boolean
        Public Property HelperLineOption As HelperLineOptions
        Public Property LevelsKeepInMemory As Integer
        Public Property RetryLoadTile As Integer
        Public Property ScaleMode As ScaleModes
        Public Property SelectedAreaFillColor As Color
        Public Property ShowTileGridLines As Boolean
        Public Sub ReloadMap()
            Invalidate()
        End Sub
        Public Function FromLocalToLatLng(ByVal x As Integer, ByVal y As Integer) As PointLatLng
            Return Position
        End Function
    End Class

End Namespace
