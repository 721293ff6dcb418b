' Stand-in for Google Earth's COM library EARTHLib: these machines have neither Google Earth nor COM.
' It holds only the members that Form1 and Form7 call, keeps the temporary places and the camera as
' Google Earth would, and writes a line to standard output for each file opened, camera set and place
' hidden, so that a run shows what Google Earth was told.

Public Class ApplicationGE
    Private camera As New CameraInfoGE
    Private temporaryPlaces As New FeatureGE

    Public Function GetCamera(ByVal considerTerrain As Integer) As CameraInfoGE
        Return camera.Copy()
    End Function

    Public Sub SetCamera(ByVal camera As CameraInfoGE, ByVal speed As Double)
        Me.camera = camera.Copy()
        Console.WriteLine("SetCamera: longitude {0}, latitude {1}, range {2}, speed {3}", camera.FocusPointLongitude, camera.FocusPointLatitude, camera.Range, speed)
    End Sub

    Public Sub OpenKmlFile(ByVal fileName As String, ByVal suppressMessages As Integer)
        Dim kml As New Xml.XmlDocument
        kml.Load(fileName)
        Dim place As New FeatureGE
        place.Name = kml.DocumentElement("Document")("name").InnerText
        temporaryPlaces.GetChildren.Add(place)
        Console.WriteLine("OpenKmlFile: {0}, place {1}", fileName, place.Name)
    End Sub

    Public Function GetTemporaryPlaces() As FeatureGE
        Return temporaryPlaces
    End Function
End Class

Public Class CameraInfoGE
    Public FocusPointLongitude As Double
    Public FocusPointLatitude As Double
    Public FocusPointAltitude As Double
    Public Range As Double
    Public Tilt As Double
    Public Azimuth As Double

    Friend Function Copy() As CameraInfoGE
        Return DirectCast(MemberwiseClone(), CameraInfoGE)
    End Function
End Class

Public Class FeatureGE
    Public Name As String = ""
    Private childFeatures As New FeatureCollectionGE
    Private visible As Integer = 1

    Public Property Visibility As Integer
        Get
            Return visible
        End Get
        Set(ByVal value As Integer)
            visible = value
            If value = 0 Then Console.WriteLine("Hidden: place {0}", Name)
        End Set
    End Property

    Public Function GetChildren() As FeatureCollectionGE
        Return childFeatures
    End Function
End Class

Public Class FeatureCollectionGE
    Inherits List(Of FeatureGE)
End Class
