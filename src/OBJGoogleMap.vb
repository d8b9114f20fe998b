Imports System.Xml

Public Class OBJGoogleMap
    ' An empty marker means that no location is stored yet.
    Public m_strAddress As String = ""
    Public m_strMarkerLatLng As String = ""
    Public m_strCenterLatLng As String = ""
    Public m_strZoom As String = ""

    ' Asks the geocoding service for the address. On success the marker, and the center when
    ' blnSetCenter is True, move to the place, kept as "lat,lng" as the service wrote it.
    Public Function GetGoogleGeoCode(ByVal strAddress As String, ByVal blnSetCenter As Boolean) As Boolean
        Dim strUrl As String = Environment.GetEnvironmentVariable("LMGOOGLEMAP_GEOCODE_URL")
        If String.IsNullOrEmpty(strUrl) Then strUrl = "http://maps.googleapis.com/maps/api/geocode/xml"
        Dim doc As New XmlDocument()
        Try
            doc.Load(strUrl & "?address=" & Uri.EscapeDataString(strAddress) & "&sensor=false")
        Catch ex As Exception
            Return False
        End Try
        If doc.SelectSingleNode("GeocodeResponse/status")?.InnerText <> "OK" Then Return False

        Dim location As XmlNode = doc.SelectSingleNode("GeocodeResponse/result/geometry/location")
        m_strMarkerLatLng = location("lat").InnerText & "," & location("lng").InnerText
        If blnSetCenter Then m_strCenterLatLng = m_strMarkerLatLng
        Return True
    End Function
End Class
