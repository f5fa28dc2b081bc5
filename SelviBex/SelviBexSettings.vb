Imports GMap.NET
Imports MylapsSDK.OnboardFeed

''' <summary>
''' Writes and reads a whole settings object with the binary formatter, so every type reachable from
''' it must be marked serializable.
''' </summary>
Public Module Objects

    ''' <summary>
    ''' Deletes any existing file first and then creates a fresh one. Any failure is rethrown to the
    ''' caller, so a True result means the whole object was written.
    ''' </summary>
    Function SaveObject(ByVal FileLocation As String, ByVal Settings As SelviBexSettings)
        Try
            If My.Computer.FileSystem.FileExists(FileLocation) Then
                My.Computer.FileSystem.DeleteFile(FileLocation)
            End If
            Dim fs As IO.Stream = New IO.FileStream(FileLocation, IO.FileMode.Create)
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            formatter.Serialize(fs, Settings)
            fs.Close()
        Catch ex As Exception
            Throw ex
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing when the file is absent. It also returns Nothing when deserialization or the
    ''' implicit cast to this type fails, because that exception is swallowed, so callers must check
    ''' for Nothing.
    ''' </summary>
    Function LoadObject(ByVal FileLocation As String) As SelviBexSettings
        Dim loadObj As SelviBexSettings = Nothing
        If My.Computer.FileSystem.FileExists(FileLocation) Then
            Dim fs As IO.Stream = New IO.FileStream(FileLocation, IO.FileMode.Open)
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Try
                loadObj = formatter.Deserialize(fs)
            Catch ex As Exception
            End Try
            ' The stream is closed on both the success and the failure path, because the catch
            ' lets control reach here.
            fs.Flush()
            fs.Close()
        End If
        Return loadObj
    End Function


End Module

''' <summary>
''' Same save and load pattern as the settings module, applied to a single track so it can be stored
''' on its own.
''' </summary>
Public Module MapObjects

    Function SaveMapObject(ByVal FileLocation As String, ByVal Map As Maps)
        Try
            If My.Computer.FileSystem.FileExists(FileLocation) Then
                My.Computer.FileSystem.DeleteFile(FileLocation)
            End If
            Dim fs As IO.Stream = New IO.FileStream(FileLocation, IO.FileMode.Create)
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            formatter.Serialize(fs, Map)
            fs.Close()
        Catch ex As Exception
            Throw ex
        End Try
        Return True
    End Function

    Function LoadMapObject(ByVal FileLocation As String) As Maps
        Dim loadObj As Maps = Nothing
        If My.Computer.FileSystem.FileExists(FileLocation) Then
            Dim fs As IO.Stream = New IO.FileStream(FileLocation, IO.FileMode.Open)
            Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Try
                loadObj = formatter.Deserialize(fs)
            Catch ex As Exception
            End Try
            fs.Flush()
            fs.Close()
        End If
        Return loadObj
    End Function
End Module

''' <summary>
''' Root of the persisted state: the tracks with their zones, connection details, map choices and
''' per-channel arrays. It is saved whole by SaveMe.
''' </summary>
<Serializable()> Public Class SelviBexSettings
    Public Version As String = "1.0.0.0"
    ''' <summary>
    ''' Has no initializer, so it is Nothing on a new instance and must be assigned before any track
    ''' method runs.
    ''' </summary>
    Public TrackList As List(Of Maps)

    Public ServerIP As String
    Public ServerUsername As String
    Public ServerPassword As String

    Public ProxyEnable As Boolean
    Public ProxyServer As String
    Public ProxyPort As Integer

    Public MyMapType As Integer
    Public MyMapProvider As Integer

    Public FileLocation As String

    ''' <summary>
    ''' Eight entries each. Brightness(7) and AutoFlag(7) also hold eight items, because the bound
    ''' is the last index.
    ''' </summary>
    Public Timeouts As Byte() = {10, 10, 10, 10, 10, 10, 10, 10}
    Public Brightness(7) As Byte
    Public AutoFlag(7) As Boolean
    Public FullCourse As Boolean = False
    Public WhiteLaps As Integer = 2

    Public OrbitsIP As String = "127.0.0.1"
    Public OrbitsKeepConnected As Boolean = False
    Public X2UpdateFreq As Integer = 10

    Private EnableLabels As Boolean

    Function NeedsUpdate(ByVal AppVer As String) As Boolean
        ' A missing stored version, or a version with fewer than four parts, forces an update.
        If Version Is Nothing Then
            Return True
        End If

        Dim myVer As String() = Version.Split(".")
        Dim appVersion As String() = AppVer.Split(".")
        If myVer.Count < 4 Or appVersion.Count < 4 Then
            Return True
        End If
        ' A part that is not a number throws here and ends in the final False.
        Try
            Dim myMaj As Integer = Integer.Parse(myVer(0))
            Dim appMaj As Integer = Integer.Parse(appVersion(0))
            Dim myMin As Integer = Integer.Parse(myVer(1))
            Dim appMin As Integer = Integer.Parse(appVersion(1))
            Dim myBuild As Integer = Integer.Parse(myVer(2))
            Dim appBuild As Integer = Integer.Parse(appVersion(2))
            Dim myRevision As Integer = Integer.Parse(myVer(3))
            Dim appRevision As Integer = Integer.Parse(appVersion(3))

            If appMaj > myMaj Then Return True
            If appMaj = myMaj Then
                If appMin > myMin Then Return True
                If appMin = myMin Then
                    If appBuild > myBuild Then Return True
                    If appBuild = myBuild Then
                        If appRevision > myRevision Then Return False
                        If appRevision = myRevision Then Return False
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        'My Ver is higher than App Ver.
        Return False
    End Function
    ''' <summary>
    ''' MemberwiseClone is shallow, so the copy shares TrackList and the byte and boolean arrays
    ''' with the original.
    ''' </summary>
    Function Clone() As SelviBexSettings
        Return Me.MemberwiseClone
    End Function
    ''' <summary>
    ''' Lets UpdateTrack keep at most one track marked to load on start.
    ''' </summary>
    Private Sub UntickAllOnStart()
        For I As Integer = 0 To TrackList.Count - 1
            TrackList(I).LoadOnStart = False
        Next
    End Sub
    ''' <summary>
    ''' Only saves once a path has been set. VB string comparison treats Nothing as empty, so an
    ''' unset path also skips the save.
    ''' </summary>
    Sub SaveMe()
        If FileLocation <> "" Then SaveObject(FileLocation, Me)
    End Sub
    ''' <summary>
    ''' Finds the first track with a matching name and overwrites its position, bearing, zoom and
    ''' start flag. It returns False when no name matches.
    ''' </summary>
    Function UpdateTrack(ByVal Name As String, ByVal Location As PointLatLng, ByVal Bearing As Integer, ByVal Zoom As Integer, ByVal LoadOnStart As Boolean) As Boolean
        ' The other flags are cleared before the match is set, so after a True result only this
        ' track is marked.
        If LoadOnStart Then
            UntickAllOnStart()
        End If
        For I As Integer = 0 To TrackList.Count - 1
            If TrackList(I).Name = Name Then
                TrackList(I).Location = Location
                TrackList(I).Bearing = Bearing
                TrackList(I).Zoom = Zoom
                TrackList(I).LoadOnStart = LoadOnStart
                Return True
            End If
        Next
        Return False
    End Function
    Function RemoveTrack(ByVal Name As String) As Boolean
        For I As Integer = 0 To TrackList.Count - 1
            If TrackList(I).Name = Name Then
                ' Returning right after RemoveAt keeps the shifted indexes from being read. Only
                ' the first match is removed.
                TrackList.RemoveAt(I)
                Return True
            End If
        Next
        Return False
    End Function
    Function RenameTrack(ByVal OldName As String, ByVal NewName As String) As Boolean
        For I As Integer = 0 To TrackList.Count - 1
            If TrackList(I).Name = OldName Then
                TrackList(I).Name = NewName
                Return True
            End If
        Next
        Return False
    End Function

    Function GetTrack(ByVal Name As String) As Maps
        For I As Integer = 0 To TrackList.Count - 1
            If TrackList(I).Name = Name Then
                Return TrackList(I)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' True means the name is already taken, which is useful before adding or renaming to avoid
    ''' duplicates.
    ''' </summary>
    Function CheckTrackName(ByVal NewTrack As String) As Boolean
        For Each Track In TrackList
            If NewTrack = Track.Name Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Scans from the end, so if several tracks are flagged, the last one in the list wins.
    ''' </summary>
    Function GetDefaultTrack() As Maps
        For I As Integer = TrackList.Count - 1 To 0 Step -1
            If TrackList(I).LoadOnStart Then
                Return TrackList(I)
            End If
        Next
        Return Nothing
    End Function
End Class
''' <summary>
''' One saved track: the map view to restore, plus the zones drawn on it.
''' </summary>
<Serializable()> Public Class Maps
    Public Name As String
    Public Location As PointLatLng
    Public Bearing As Integer
    Public Zoom As Integer
    Public LoadOnStart As Boolean
    Public ZoneList As New List(Of Zones)
    Function RemoveZone(ByVal Name As String) As Boolean
        For I As Integer = 0 To ZoneList.Count - 1
            If ZoneList(I).Name = Name Then
                ZoneList.RemoveAt(I)
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Also renames the polygon, so the drawn shape keeps matching the zone's own name.
    ''' </summary>
    Function RenameZone(ByVal OldName As String, ByVal NewName As String) As Boolean
        For I As Integer = 0 To ZoneList.Count - 1
            If ZoneList(I).Name = OldName Then
                ZoneList(I).Name = NewName
                ZoneList(I).Poly.Name = NewName
                Return True
            End If
        Next
        Return False
    End Function
    Function GetZone(ByVal Name As String) As Zones
        For I As Integer = 0 To ZoneList.Count - 1
            If ZoneList(I).Name = Name Then
                Return ZoneList(I)
            End If
        Next
        Return Nothing
    End Function
    Function CheckZoneName(ByVal NewZone As String) As Boolean
        For Each Zone As Zones In ZoneList
            If NewZone = Zone.Name Then
                Return True
            End If
        Next
        Return False
    End Function
End Class

''' <summary>
''' A named area on the track map. Its shape is held both as raw points and as a map polygon.
''' </summary>
<Serializable()> Public Class Zones
    Sub New(ByVal Name As String)
        ' Field initializers run before this body, so PointsList already exists when the polygon
        ' is built from it. The polygon gets the given name.
        Poly = New GMap.NET.WindowsForms.GMapPolygon(PointsList, Name)
    End Sub
    Public Name As String
    Public ZoneType As Integer
    Public LinkedZone As String
    Public SendBlue As Boolean
    Public Flag As Flag = flag.White
    Public Poly As GMap.NET.WindowsForms.GMapPolygon
    Public PointsList As New List(Of PointLatLng)
    ''' <summary>
    ''' Builds a new polygon from the same points and name with a light blue fill at alpha 50 of
    ''' 255, leaving the stored Poly unchanged.
    ''' </summary>
    Public Function GetGhost() As GMap.NET.WindowsForms.GMapPolygon
        Dim NewPoly As New GMap.NET.WindowsForms.GMapPolygon(Me.Poly.Points, Me.Poly.Name)
        NewPoly.Fill = New SolidBrush(Color.FromArgb(50, Color.LightBlue))
        NewPoly.Stroke = New Pen(Color.LightBlue, 1)
        Return NewPoly
    End Function
    ''' <summary>
    ''' Same as GetGhost, but with a translucent green fill and a black outline, so the two styles
    ''' can be swapped on the map.
    ''' </summary>
    Public Function GetNotGhost() As GMap.NET.WindowsForms.GMapPolygon
        Dim NewPoly As New GMap.NET.WindowsForms.GMapPolygon(Me.Poly.Points, Me.Poly.Name)
        NewPoly.Fill = New SolidBrush(Color.FromArgb(50, Color.Green))
        NewPoly.Stroke = New Pen(Color.Black, 1)
        Return NewPoly
    End Function
End Class
