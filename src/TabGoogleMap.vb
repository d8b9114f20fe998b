' Provides a property tab that edits an OBJGoogleMap's address, zoom, center and marker through a
' Google Maps page hosted in WebBrowser1. Init runs once. It fills a default place when no marker
' is stored, then calls ShowMap, which writes the HTML and script into the browser. The page
' reports each map move or marker drag by setting its document title. The title handler parses
' that title into pending fields and restarts Timer1, whose tick copies them into the map object
' with an undo entry. Pressing Enter in the address box, or leaving it, geocodes the typed address
' and redraws the map.
Imports LMHypKernelWrp9
Imports LMWebCreatorKernelRes9

Public Class TabGoogleMap
    Public m_objwrp As CLMObject
    Public m_googlemap As OBJGoogleMap
    Public m_kernel As CLMKernel
    Public lang As String
    ''' <summary>
    ''' Both come from the kernel's language tag: lang holds the part before the hyphen and slang
    ''' the part after it.
    ''' </summary>
    Public slang As String

    Private m_blnInitDone As Boolean = False
    ''' <summary>
    ''' These hold the values parsed from the page title, waiting for Timer1 to commit them. They
    ''' stay Nothing until the page reports once.
    ''' </summary>
    Private m_strZoom As String
    Private m_strCenterLatLng As String
    Private m_strMarkerLatLng As String

    Public Sub New(ByVal objmanage As OBJGoogleMap, ByVal obj As CLMObject)

        m_googlemap = objmanage
        m_objwrp = obj
        m_objwrp.GetKernel(m_kernel)

        Dim lang_full As String
        m_kernel.GetAppliactionLanguage(lang_full)
        ' The tag must contain a hyphen. For example, "fr-FR" gives lang "fr" and slang "FR".
        Dim lang_parts As String() = lang_full.Split(New Char() {"-"c})
        lang = lang_parts(0)
        slang = lang_parts(1)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' This runs after InitializeComponent because the controls exist only once it has created
        ' them.
        LMInitControls(Me.Controls, m_kernel)
    End Sub

    Public Sub Init()
        If m_blnInitDone = True Then Return
        m_objwrp.GetKernel(m_kernel)
        FillObjetTab()

        m_blnInitDone = True
    End Sub

    Private Sub FillObjetTab()
        ' An empty marker means no location is stored. The current culture picks a default city,
        ' and any culture not listed falls back to Washington. The center is set equal to the
        ' marker and the zoom to 9, and the stored address is overwritten.
        If m_googlemap.m_strMarkerLatLng = "" Then
            If System.Threading.Thread.CurrentThread.CurrentCulture.Name = "de-DE" Then
                m_googlemap.m_strAddress = "Berlin"
                m_googlemap.m_strMarkerLatLng = "52.5160713195801,13.3769798278809"
                m_googlemap.m_strCenterLatLng = m_googlemap.m_strMarkerLatLng
                m_googlemap.m_strZoom = "9"
            ElseIf System.Threading.Thread.CurrentThread.CurrentCulture.Name = "es-ES" Then
                m_googlemap.m_strAddress = "Madrid"
                m_googlemap.m_strMarkerLatLng = "40.4202995300293,-3.70577001571655"
                m_googlemap.m_strCenterLatLng = m_googlemap.m_strMarkerLatLng
                m_googlemap.m_strZoom = "9"
            ElseIf System.Threading.Thread.CurrentThread.CurrentCulture.Name = "nl-NL" Then
                m_googlemap.m_strAddress = "Amsterdam"
                m_googlemap.m_strMarkerLatLng = "52.373119354248,4.89318990707397"
                m_googlemap.m_strCenterLatLng = m_googlemap.m_strMarkerLatLng
                m_googlemap.m_strZoom = "9"
            ElseIf System.Threading.Thread.CurrentThread.CurrentCulture.Name = "fr-FR" Then
                m_googlemap.m_strAddress = "Paris"
                m_googlemap.m_strMarkerLatLng = "48.8566667,2.3509871"
                m_googlemap.m_strCenterLatLng = m_googlemap.m_strMarkerLatLng
                m_googlemap.m_strZoom = "9"
            Else
                m_googlemap.m_strAddress = "Washington"
                m_googlemap.m_strMarkerLatLng = "38.8903694152832,-77.0319595336914"
                m_googlemap.m_strCenterLatLng = m_googlemap.m_strMarkerLatLng
                m_googlemap.m_strZoom = "9"
            End If
        End If

        TextBoxAddress.Text = m_googlemap.m_strAddress
        ShowMap()
    End Sub

    Private Sub ShowMap()
        Dim htmlMap As String = "<!DOCTYPE html>"
        htmlMap = htmlMap & "<html>"
        htmlMap = htmlMap & "<head>"
        htmlMap = htmlMap & "    <script type='text/javascript' src='http://maps.google.com/maps/api/js?sensor=false'></script>"
        htmlMap = htmlMap & "</head>"
        htmlMap = htmlMap & "<body>"
        ' The map div is 10 pixels smaller than the browser in each direction, using the control's
        ' size at the moment ShowMap runs.
        htmlMap = htmlMap & "<div id='GoogleMap1' style='width:" & WebBrowser1.Width - 10 & "px;height:" & WebBrowser1.Height - 10 & "px;'></div>"
        htmlMap = htmlMap & "</body>"
        htmlMap = htmlMap & "</html>"

        htmlMap = htmlMap & "<script>"
        htmlMap = htmlMap & "var map;"
        htmlMap = htmlMap & "var marker;"
        htmlMap = htmlMap & "function InitGoogleMap(divid,CenterLat,CenteLg,MarkerLat,MarkerLg) {"
        htmlMap = htmlMap & "    var Centerlatlng = new google.maps.LatLng(CenterLat, CenteLg);"
        htmlMap = htmlMap & "    var Markerlatlng = new google.maps.LatLng(MarkerLat,MarkerLg);"
        htmlMap = htmlMap & "    var myOptions = {"
        ' The zoom string is inserted as a raw script literal, so it must be numeric text.
        htmlMap = htmlMap & "        zoom: " & m_googlemap.m_strZoom & ","
        htmlMap = htmlMap & "        center : Centerlatlng,"
        htmlMap = htmlMap & "        streetViewControl: false,"
        htmlMap = htmlMap & "        mapTypeControl: false,"
        htmlMap = htmlMap & "        zoomControl: true,"
        htmlMap = htmlMap & "        zoomControlOptions: { style: google.maps.ZoomControlStyle.SMALL }, "
        htmlMap = htmlMap & "        mapTypeId : google.maps.MapTypeId.ROADMAP"
        htmlMap = htmlMap & "     };"
        htmlMap = htmlMap & "   map = new google.maps.Map(document.getElementById(divid), myOptions);"
        htmlMap = htmlMap & "   marker = new google.maps.Marker({ map: map, position: Markerlatlng, draggable:true, animation: google.maps.Animation.DROP});"
        ' Both a map pan or zoom and releasing the dragged marker call the same reporter.
        htmlMap = htmlMap & "   google.maps.event.addListener(map, 'bounds_changed',GoogleEventCoordsChanged);"
        htmlMap = htmlMap & "   google.maps.event.addListener(marker, 'mouseup',GoogleEventCoordsChanged);"
        htmlMap = htmlMap & "}"

        htmlMap = htmlMap & "function GoogleEventCoordsChanged()"
        htmlMap = htmlMap & "{"
        ' The title becomes "lmzz," followed by zoom, center and marker position. With LatLng's
        ' "(lat, lng)" text this gives, for example, "lmzz,9,(48.85, 2.35),(48.85, 2.35)".
        htmlMap = htmlMap & "document.title='lmzz,'+map.zoom+"",""+map.center+"",""+marker.position;"
        htmlMap = htmlMap & "}"

        ' Each stored "lat,lng" string expands into two arguments. For example,
        ' "48.8566667,2.3509871" supplies both the latitude and the longitude, so the call
        ' receives four numbers.
        htmlMap = htmlMap & "InitGoogleMap('GoogleMap1'," & m_googlemap.m_strCenterLatLng & ", " & m_googlemap.m_strMarkerLatLng & ")"
        htmlMap = htmlMap & "</script>"
        WebBrowser1.DocumentText = htmlMap
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped first so that each burst of title changes commits at most once.
        Timer1.Stop()
        ' If nothing differs from the stored values, no undo entry or property change is produced.
        If m_googlemap.m_strZoom = m_strZoom And m_googlemap.m_strCenterLatLng = m_strCenterLatLng And m_googlemap.m_strMarkerLatLng = m_strMarkerLatLng Then
            Return
        End If

        ' The undo entry is pushed before the fields are overwritten.
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_googlemap.m_strZoom = m_strZoom
        m_googlemap.m_strCenterLatLng = m_strCenterLatLng
        m_googlemap.m_strMarkerLatLng = m_strMarkerLatLng
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    Public Sub StartTimerRefresh()
        ' Restarting the timer makes each new report postpone the commit until reports stop
        ' arriving.
        Timer1.Stop()
        Timer1.Start()
    End Sub

    Private Sub WebBrowser1_DocumentTitleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.DocumentTitleChanged
        ' Splitting the example title on commas yields six parts: "lmzz", "9", "(48.85", " 2.35)",
        ' "(48.85", " 2.35)". Any other count or prefix is ignored.
        Dim parts As String() = WebBrowser1.DocumentTitle.Split(New Char() {","c})
        If parts Is Nothing Then Return
        If parts.Length <> 6 Then Return
        If parts(0) <> "lmzz" Then Return

        m_strZoom = parts(1).Trim()
        ' Substring(1) drops "(" from the latitude part, and dropping the last character removes
        ' ")" from the longitude part. Trim removes the space, which gives "48.85,2.35".
        m_strCenterLatLng = (parts(2).Substring(1)).Trim() & "," & (parts(3).Substring(0, parts(3).Length - 1)).Trim()
        m_strMarkerLatLng = (parts(4).Substring(1)).Trim() & "," & (parts(5).Substring(0, parts(5).Length - 1)).Trim()

        StartTimerRefresh()
    End Sub

    Private Sub TextBoxAddress_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAddress.KeyUp
        If (e.KeyCode = Keys.Enter) Then
            ' Enter goes through the same commit path as leaving the box, passing Nothing for the
            ' unused arguments.
            TextBoxAddress_LostFocus(Nothing, Nothing)
        End If

        If (e.KeyCode = Keys.Escape) Then
            ' Escape restores the stored address and puts the caret at its end.
            TextBoxAddress.Text = m_googlemap.m_strAddress
            TextBoxAddress.SelectionStart = TextBoxAddress.Text.Length
        End If
    End Sub

    Private Sub TextBoxAddress_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxAddress.LostFocus
        Try
            'Verification
            If (m_googlemap.m_strAddress = TextBoxAddress.Text) Then Return
            ' The new address is stored before geocoding. If GetGoogleGeoCode returns False, the
            ' address stays changed, but the map is not redrawn and no property change is
            ' reflected.
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_googlemap.m_strAddress = TextBoxAddress.Text
            Me.Cursor = Cursors.WaitCursor
            Dim blnResult As Boolean = m_googlemap.GetGoogleGeoCode(TextBoxAddress.Text, True)
            Me.Cursor = Cursors.Default
            If (blnResult = False) Then Return
            ShowMap()
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        Catch ex As Exception
            ' The cursor is reset here too, because an exception thrown by the geocode call would
            ' skip the reset above.
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
