' Stand-in for the GMap.NET map control library (GMap.NET.Core and GMap.NET.WindowsForms), which
' no package registry here serves. It holds only the types and members that FenteTia and SelviBex use.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Runtime.Serialization

Namespace GMap.NET

    ''' <summary>
    ''' A latitude/longitude pair that compares by value. The default value (0, 0) is what Nothing
    ''' gives, so "p <> Nothing" tells a found position from none.
    ''' </summary>
    <Serializable()> Public Structure PointLatLng
        ''' <summary>
        ''' Lat and Lng are public fields here, whereas GMap.NET exposes them as properties.
        ''' </summary>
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
            Return (Lat, Lng).GetHashCode()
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

    ''' <summary>
    ''' A marker drawn with the caller's bitmap centred on its position, or with a pin of the given
    ''' type whose tip is on its position.
    ''' </summary>
    Public Class GMarkerGoogle : Inherits GMapMarker
        Public Sub New(ByVal Position As PointLatLng, ByVal Bitmap As Bitmap)
            MyBase.New(Position)
            Me.Bitmap = Bitmap
        End Sub
        ''' <summary>
        ''' Pins are drawn as simple shapes here, whereas GMap.NET loads pin images from its own
        ''' resources.
        ''' </summary>
        Public Sub New(ByVal Position As PointLatLng, ByVal Type As GMarkerGoogleType)
            MyBase.New(Position)
            PinTip = True
            If Type = GMarkerGoogleType.green_pushpin Then
                Bitmap = Pin(Color.LimeGreen, 16, 28)
            Else
                Bitmap = Pin(Color.Red, 10, 18)
            End If
        End Sub
        Private Shared Function Pin(ByVal Colour As Color, ByVal W As Integer, ByVal H As Integer) As Bitmap
            Dim bmp As New Bitmap(W, H)
            Using g As Graphics = Graphics.FromImage(bmp), b As New SolidBrush(Colour)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                g.DrawLine(Pens.DimGray, W \ 2, W \ 2, W \ 2, H - 1)
                g.FillEllipse(b, 0, 0, W - 1, W - 1)
                g.DrawEllipse(Pens.Black, 0, 0, W - 1, W - 1)
            End Using
            Return bmp
        End Function
    End Class

End Namespace

Namespace GMap.NET.WindowsForms

    Public Enum HelperLineOptions
        DontShow
    End Enum

    Public Enum ScaleModes
        [Integer]
    End Enum

    ''' <summary>A change to what is drawn repaints the map that shows the marker's overlay.</summary>
    Public MustInherit Class GMapMarker
        Friend Overlay As GMapOverlay
        Friend PinTip As Boolean
        Private _Position As PointLatLng
        Private _Bitmap As Bitmap
        Private _ToolTipText As String
        Private _IsVisible As Boolean = True
        Public ReadOnly ToolTip As New ToolTips.GMapToolTip
        Public Tag As Object
        Protected Sub New(ByVal Position As PointLatLng)
            _Position = Position
        End Sub
        Public Property Position As PointLatLng
            Get
                Return _Position
            End Get
            Set(ByVal value As PointLatLng)
                _Position = value
                Changed()
            End Set
        End Property
        Public Property Bitmap As Bitmap
            Get
                Return _Bitmap
            End Get
            Set(ByVal value As Bitmap)
                _Bitmap = value
                Changed()
            End Set
        End Property
        Public Property ToolTipText As String
            Get
                Return _ToolTipText
            End Get
            Set(ByVal value As String)
                _ToolTipText = value
                Changed()
            End Set
        End Property
        Public Property IsVisible As Boolean
            Get
                Return _IsVisible
            End Get
            Set(ByVal value As Boolean)
                _IsVisible = value
                Changed()
            End Set
        End Property
        Private Sub Changed()
            If Overlay IsNot Nothing AndAlso Overlay.Control IsNot Nothing Then Overlay.Control.Invalidate()
        End Sub
    End Class

    ''' <summary>
    ''' Serializable with its name, points and hit-test setting. Brushes and pens cannot be
    ''' serialized, so a loaded polygon gets the default Fill and Stroke back.
    ''' </summary>
    <Serializable()> Public Class GMapPolygon
        Public Name As String
        Public ReadOnly Points As List(Of PointLatLng)
        <NonSerialized()> Public Fill As Brush
        <NonSerialized()> Public Stroke As Pen
        Public IsHitTestVisible As Boolean
        Public Sub New(ByVal Points As List(Of PointLatLng), ByVal Name As String)
            Me.Points = New List(Of PointLatLng)(Points)
            Me.Name = Name
            SetDefaults(Nothing)
        End Sub
        <OnDeserialized()> Private Sub SetDefaults(ByVal Context As StreamingContext)
            Fill = New SolidBrush(Color.FromArgb(50, Color.MidnightBlue))
            Stroke = New Pen(Color.MidnightBlue, 1)
        End Sub
        ''' <summary>Even-odd test in latitude/longitude: a ray from p crosses the edges an odd number of times.</summary>
        Public Function IsInside(ByVal p As PointLatLng) As Boolean
            Dim inside As Boolean = False
            Dim j As Integer = Points.Count - 1
            For i As Integer = 0 To Points.Count - 1
                Dim a As PointLatLng = Points(i), b As PointLatLng = Points(j)
                If (a.Lat > p.Lat) <> (b.Lat > p.Lat) AndAlso p.Lng < (b.Lng - a.Lng) * (p.Lat - a.Lat) / (b.Lat - a.Lat) + a.Lng Then
                    inside = Not inside
                End If
                j = i
            Next
            Return inside
        End Function
    End Class

    Public Class GMapRoute
        Public Name As String
        Public ReadOnly Points As List(Of PointLatLng)
        Public Stroke As New Pen(Color.MidnightBlue, 3)
        Public Sub New(ByVal Points As List(Of PointLatLng), ByVal Name As String)
            Me.Points = New List(Of PointLatLng)(Points)
            Me.Name = Name
        End Sub
    End Class

    ''' <summary>Adding or removing a marker, polygon or route repaints the map the overlay is on.</summary>
    Public Class GMapOverlay
        Public Id As String
        Public ReadOnly Markers As New ObservableCollection(Of GMapMarker)
        Public ReadOnly Polygons As New ObservableCollection(Of GMapPolygon)
        Public ReadOnly Routes As New ObservableCollection(Of GMapRoute)
        Private _Control As GMapControl
        Public Sub New(ByVal Id As String)
            Me.Id = Id
            AddHandler Markers.CollectionChanged, AddressOf ItemsChanged
            AddHandler Polygons.CollectionChanged, AddressOf ItemsChanged
            AddHandler Routes.CollectionChanged, AddressOf ItemsChanged
        End Sub
        Public Property Control As GMapControl
            Get
                Return _Control
            End Get
            Friend Set(ByVal value As GMapControl)
                _Control = value
            End Set
        End Property
        Public Sub Clear()
            Markers.Clear()
            Polygons.Clear()
            Routes.Clear()
        End Sub
        Private Sub ItemsChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
            If e.NewItems IsNot Nothing Then
                For Each m As GMapMarker In e.NewItems.OfType(Of GMapMarker)()
                    m.Overlay = Me
                Next
            End If
            If _Control IsNot Nothing Then _Control.Invalidate()
        End Sub
    End Class

    ''' <summary>
    ''' A map without tiles (there is no network): it paints EmptyTileColor, then each overlay in
    ''' order (polygons, routes, visible markers), projected with Web Mercator around Position at
    ''' Zoom and turned so that the compass direction Bearing points up. The tooltip of the marker
    ''' under the mouse is drawn on top. The right button drags the map (the left one is left to
    ''' the forms, which place zone points with it) and the wheel zooms on the point under the mouse.
    ''' </summary>
    Public Class GMapControl : Inherits Control
        Public Event OnMarkerClick(ByVal item As GMapMarker, ByVal e As MouseEventArgs)
        Public Event OnPolygonClick(ByVal item As GMapPolygon, ByVal e As MouseEventArgs)
        Public Event OnMapDrag()
        Public Event OnMapZoomChanged()
        Public ReadOnly Overlays As New ObservableCollection(Of GMapOverlay)
        ''' <summary>
        ''' Stored but never read, so no tiles are fetched or drawn from the provider, unlike
        ''' GMap.NET, which loads tiles through it.
        ''' </summary>
        Public Property MapProvider As MapProviders.GMapProvider
        Public Property MinZoom As Integer = 0
        Public Property MaxZoom As Integer = 20
        Public Property EmptyTileColor As Color = Color.Navy
        Public Property CanDragMap As Boolean = True
        Public Property MarkersEnabled As Boolean = True
        Public Property PolygonsEnabled As Boolean = True
        Public Property RoutesEnabled As Boolean = True
        Public Property MouseWheelZoomEnabled As Boolean = True
        ''' <summary>
        ''' MouseWheelZoomType and IgnoreMarkerOnMouseWheel are stored but never read. OnMouseWheel
        ''' always recentres on the mouse point and zooms even when the mouse is over a marker.
        ''' </summary>
        Public Property MouseWheelZoomType As MouseWheelZoomType
        Public Property IgnoreMarkerOnMouseWheel As Boolean
        Public Property ShowCenter As Boolean = True
        ' Tile and selection settings: accepted, with no tiles to apply them to.
        Public Property GrayScaleMode As Boolean
        Public Property NegativeMode As Boolean
        Public Property HelperLineOption As HelperLineOptions
        Public Property LevelsKeepInMemory As Integer
        Public Property RetryLoadTile As Integer
        Public Property ScaleMode As ScaleModes
        Public Property SelectedAreaFillColor As Color
        Public Property ShowTileGridLines As Boolean
        Private _Position As PointLatLng
        Private _Zoom As Double
        Private _Bearing As Single
        Private DragFrom As Point? = Nothing
        Private Dragged As Boolean
        Private HoverMarker As GMapMarker

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            AddHandler Overlays.CollectionChanged, AddressOf OverlaysChanged
        End Sub
        Private Sub OverlaysChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
            If e.NewItems IsNot Nothing Then
                For Each o As GMapOverlay In e.NewItems
                    o.Control = Me
                Next
            End If
            Invalidate()
        End Sub

        Public Property Position As PointLatLng
            Get
                Return _Position
            End Get
            Set(ByVal value As PointLatLng)
                _Position = value
                Invalidate()
            End Set
        End Property
        ''' <summary>Kept within MinZoom and MaxZoom; a change raises OnMapZoomChanged.</summary>
        Public Property Zoom As Double
            Get
                Return _Zoom
            End Get
            Set(ByVal value As Double)
                value = Math.Max(MinZoom, Math.Min(MaxZoom, value))
                If value <> _Zoom Then
                    _Zoom = value
                    Invalidate()
                    RaiseEvent OnMapZoomChanged()
                End If
            End Set
        End Property
        Public Property Bearing As Single
            Get
                Return _Bearing
            End Get
            Set(ByVal value As Single)
                _Bearing = value
                Invalidate()
            End Set
        End Property
        ''' <summary>A map has no size of its own to fit, so it keeps the size its anchors give it.</summary>
        Public Overrides Property AutoSize As Boolean
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property
        ''' <summary>
        ''' This only repaints, whereas GMap.NET's ReloadMap also reloads map tiles, and there are
        ''' none here.
        ''' </summary>
        Public Sub ReloadMap()
            Invalidate()
        End Sub
        Public Shadows Sub Update()
            Invalidate()
            MyBase.Update()
        End Sub

        ''' <summary>Web Mercator world pixels at the current zoom (256 pixels for the world at zoom 0).</summary>
        Private Function World(ByVal p As PointLatLng) As (X As Double, Y As Double)
            Dim size As Double = 256 * Math.Pow(2, _Zoom)
            Dim s As Double = Math.Sin(Math.Max(-85.05112878, Math.Min(85.05112878, p.Lat)) * Math.PI / 180)
            Return ((p.Lng + 180) / 360 * size, (0.5 - Math.Log((1 + s) / (1 - s)) / (4 * Math.PI)) * size)
        End Function
        Private Function FromLatLngToLocal(ByVal p As PointLatLng) As PointF
            Dim w = World(p), c = World(_Position)
            Dim a As Double = -_Bearing * Math.PI / 180
            Dim dx As Double = w.X - c.X, dy As Double = w.Y - c.Y
            Return New PointF(CSng(Width / 2 + dx * Math.Cos(a) - dy * Math.Sin(a)), CSng(Height / 2 + dx * Math.Sin(a) + dy * Math.Cos(a)))
        End Function
        Public Function FromLocalToLatLng(ByVal x As Double, ByVal y As Double) As PointLatLng
            Dim a As Double = _Bearing * Math.PI / 180
            Dim lx As Double = x - Width / 2, ly As Double = y - Height / 2
            Dim c = World(_Position), size As Double = 256 * Math.Pow(2, _Zoom)
            Dim wx As Double = c.X + lx * Math.Cos(a) - ly * Math.Sin(a)
            Dim wy As Double = c.Y + lx * Math.Sin(a) + ly * Math.Cos(a)
            Return New PointLatLng(Math.Atan(Math.Sinh(Math.PI * (1 - 2 * wy / size))) * 180 / Math.PI, wx / size * 360 - 180)
        End Function

        Private Function MarkerBounds(ByVal m As GMapMarker) As Rectangle
            Dim p As PointF = FromLatLngToLocal(m.Position)
            Return New Rectangle(CInt(p.X) - m.Bitmap.Width \ 2, CInt(p.Y) - If(m.PinTip, m.Bitmap.Height, m.Bitmap.Height \ 2), m.Bitmap.Width, m.Bitmap.Height)
        End Function
        Private Function MarkerAt(ByVal pt As Point) As GMapMarker
            If Not MarkersEnabled Then Return Nothing
            For Each o As GMapOverlay In Overlays.Reverse()
                For Each m As GMapMarker In o.Markers.Reverse()
                    If m.IsVisible AndAlso m.Bitmap IsNot Nothing AndAlso MarkerBounds(m).Contains(pt) Then Return m
                Next
            Next
            Return Nothing
        End Function
        Private Function PolygonAt(ByVal pt As Point) As GMapPolygon
            If Not PolygonsEnabled Then Return Nothing
            Dim p As PointLatLng = FromLocalToLatLng(pt.X, pt.Y)
            For Each o As GMapOverlay In Overlays.Reverse()
                For Each poly As GMapPolygon In o.Polygons.Reverse()
                    If poly.IsHitTestVisible AndAlso poly.IsInside(p) Then Return poly
                Next
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(EmptyTileColor)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim tip As GMapMarker = Nothing
            For Each o As GMapOverlay In Overlays
                If PolygonsEnabled Then
                    For Each poly As GMapPolygon In o.Polygons
                        Dim pts As PointF() = poly.Points.Select(AddressOf FromLatLngToLocal).ToArray()
                        If pts.Length > 2 AndAlso poly.Fill IsNot Nothing Then g.FillPolygon(poly.Fill, pts)
                        If pts.Length > 1 AndAlso poly.Stroke IsNot Nothing Then g.DrawPolygon(poly.Stroke, pts)
                    Next
                End If
                If RoutesEnabled Then
                    For Each r As GMapRoute In o.Routes
                        If r.Points.Count > 1 Then g.DrawLines(r.Stroke, r.Points.Select(AddressOf FromLatLngToLocal).ToArray())
                    Next
                End If
                If MarkersEnabled Then
                    For Each m As GMapMarker In o.Markers
                        If m.IsVisible AndAlso m.Bitmap IsNot Nothing Then
                            g.DrawImage(m.Bitmap, MarkerBounds(m))
                            If m Is HoverMarker Then tip = m
                        End If
                    Next
                End If
            Next
            If tip IsNot Nothing AndAlso Not String.IsNullOrEmpty(tip.ToolTipText) Then
                Dim r As Rectangle = MarkerBounds(tip)
                Dim pad As Size = tip.ToolTip.TextPadding
                Dim text As SizeF = g.MeasureString(tip.ToolTipText, Font)
                Dim box As New RectangleF(r.Right, r.Top, text.Width + pad.Width, text.Height + pad.Height)
                g.FillRectangle(tip.ToolTip.Fill, box)
                g.DrawRectangle(tip.ToolTip.Stroke, box.X, box.Y, box.Width, box.Height)
                g.DrawString(tip.ToolTipText, Font, tip.ToolTip.Foreground, box.X + pad.Width / 2.0F, box.Y + pad.Height / 2.0F)
            End If
            If ShowCenter Then
                g.DrawLine(Pens.Red, Width \ 2 - 5, Height \ 2, Width \ 2 + 5, Height \ 2)
                g.DrawLine(Pens.Red, Width \ 2, Height \ 2 - 5, Width \ 2, Height \ 2 + 5)
            End If
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Focus()
            If e.Button = MouseButtons.Right Then
                DragFrom = e.Location
                Dragged = False
            End If
            MyBase.OnMouseDown(e)
        End Sub
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            If CanDragMap AndAlso DragFrom.HasValue AndAlso e.Button = MouseButtons.Right AndAlso e.Location <> DragFrom.Value Then
                Position = FromLocalToLatLng(Width / 2 - (e.X - DragFrom.Value.X), Height / 2 - (e.Y - DragFrom.Value.Y))
                DragFrom = e.Location
                Dragged = True
                RaiseEvent OnMapDrag()
            End If
            Dim m As GMapMarker = MarkerAt(e.Location)
            If m IsNot HoverMarker Then
                HoverMarker = m
                Invalidate()
            End If
            MyBase.OnMouseMove(e)
        End Sub
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            If e.Button = MouseButtons.Right Then DragFrom = Nothing
            MyBase.OnMouseUp(e)
        End Sub
        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            HoverMarker = Nothing
            Invalidate()
            MyBase.OnMouseLeave(e)
        End Sub
        ''' <summary>A click that ended a drag is no click on a marker or polygon.</summary>
        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            If Not (e.Button = MouseButtons.Right AndAlso Dragged) Then
                Dim m As GMapMarker = MarkerAt(e.Location)
                If m IsNot Nothing Then RaiseEvent OnMarkerClick(m, e)
                Dim poly As GMapPolygon = PolygonAt(e.Location)
                If poly IsNot Nothing Then RaiseEvent OnPolygonClick(poly, e)
            End If
            MyBase.OnMouseClick(e)
        End Sub
        ''' <summary>The point under the mouse becomes the centre, then the zoom steps by one.</summary>
        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            If MouseWheelZoomEnabled Then
                Position = FromLocalToLatLng(e.X, e.Y)
                Zoom = _Zoom + Math.Sign(e.Delta)
            End If
            MyBase.OnMouseWheel(e)
        End Sub
    End Class

End Namespace
