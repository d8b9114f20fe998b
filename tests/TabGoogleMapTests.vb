Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports LMHypKernelWrp9
Imports NUnit.Framework

Public Class TabGoogleMapTests
    ''' <summary>
    ''' The place a new map is expected to get under it-IT. It is also the unchanged place the timer
    ''' and geocoding-failure tests expect.
    ''' </summary>
    Private Const Washington As String = "38.8903694152832,-77.0319595336914"
    Private Const Instance As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Private m_map As OBJGoogleMap
    Private m_tab As TabGoogleMap
    Private m_box As TextBox
    Private m_output As StringWriter
    Private m_geocodeUrl As String

    ' Runs the geocoding stand-in in this process and waits until it takes connections.
    <OneTimeSetUp>
    Public Sub StartGeocodeStandIn()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim server As New Thread(Sub() Geocode.Main({port.ToString()})) With {.IsBackground = True}
        server.Start()
        ' The loop polls every 100 ms for about a minute. If the server never answers, setup still
        ' ends, and the geocoding tests fail later instead.
        For attempt As Integer = 1 To 600
            Try
                Using client As New Sockets.TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As Sockets.SocketException
                Thread.Sleep(100)
            End Try
        Next
        m_geocodeUrl = "http://127.0.0.1:" & port & "/"
    End Sub

    ' Opens the tab as the host does, under the given culture, then records what the kernel is told.
    Private Sub Open(ByVal map As OBJGoogleMap, Optional ByVal culture As String = "en-US")
        Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
        Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture
        ' GetGoogleGeoCode reads this variable on every call, so a test can change it after Open,
        ' as the failure test does.
        Environment.SetEnvironmentVariable("LMGOOGLEMAP_GEOCODE_URL", m_geocodeUrl)
        m_map = map
        m_tab = New TabGoogleMap(map, New CLMObject With {.objectname = "GoogleMap1"})
        m_tab.Init()
        m_box = CType(m_tab.Controls("Panel1").Controls("TextBoxAddress"), TextBox)
        ' Output is captured after Init, so any kernel calls made while opening are not recorded.
        m_output = New StringWriter()
        Console.SetOut(m_output)
    End Sub

    Private Sub KeyUp(ByVal key As Keys)
        ' OnKeyUp is protected. Calling it through reflection raises the box's KeyUp handlers
        ' without needing a shown, focused window.
        GetType(Control).GetMethod("OnKeyUp", Instance).Invoke(m_box, {New KeyEventArgs(key)})
    End Sub

    Private Sub AssertKernelTold(ByVal ParamArray lines As String())
        ' Console.WriteLine ends each line with Environment.NewLine. With no lines given, the
        ' expected output is empty, meaning the kernel was told nothing.
        Assert.That(m_output.ToString(), [Is].EqualTo(String.Concat(lines.Select(Function(line) line & Environment.NewLine))))
    End Sub

    Private Sub AssertPlace(ByVal address As String, ByVal marker As String, ByVal center As String)
        Assert.That({m_map.m_strAddress, m_map.m_strMarkerLatLng, m_map.m_strCenterLatLng}, [Is].EqualTo({address, marker, center}))
    End Sub

    <TestCase("de-DE", "Berlin", "52.5160713195801,13.3769798278809")>
    <TestCase("es-ES", "Madrid", "40.4202995300293,-3.70577001571655")>
    <TestCase("nl-NL", "Amsterdam", "52.373119354248,4.89318990707397")>
    <TestCase("fr-FR", "Paris", "48.8566667,2.3509871")>
    <TestCase("it-IT", "Washington", Washington)>
    Public Sub OpeningANewMapShowsTheCulturesDefaultPlace(ByVal culture As String, ByVal address As String, ByVal latLng As String)
        Open(New OBJGoogleMap(), culture)

        AssertPlace(address, latLng, latLng)
        Assert.That(m_map.m_strZoom, [Is].EqualTo("9"))
        Assert.That(m_box.Text, [Is].EqualTo(address))
        ' The tab is expected to split the culture name, so "de-DE" gives "de|DE".
        Assert.That(m_tab.lang & "|" & m_tab.slang, [Is].EqualTo(culture.Replace("-", "|")))
    End Sub

    <Test>
    Public Sub OpeningAStoredMapKeepsItsPlaceAndASecondInitChangesNothing()
        Open(New OBJGoogleMap With {.m_strAddress = "Rome", .m_strMarkerLatLng = "41.9,12.5", .m_strCenterLatLng = "41.8,12.4", .m_strZoom = "5"}, "de-DE")
        m_map.m_strAddress = "Oslo"
        ' The map's address was changed to Oslo, but the box must still show Rome, so this second
        ' Init is expected to reload nothing.
        m_tab.Init()

        AssertPlace("Oslo", "41.9,12.5", "41.8,12.4")
        Assert.That(m_box.Text, [Is].EqualTo("Rome"))
    End Sub

    <TestCase("12", "1.5,2.5", "3.5,4.5", "PushUndoModifyObject GoogleMap1", "ReflectPropertyChange GoogleMap1")>
    <TestCase("9", Washington, Washington)>
    Public Sub AMapMoveIsCommittedOnTheTimerTickWhenItChangesSomething(ByVal zoom As String, ByVal center As String, ByVal marker As String, ByVal ParamArray told As String())
        Open(New OBJGoogleMap())
        ' Setting the tab's private fields stands in for the map page reporting a new zoom, center
        ' and marker.
        GetType(TabGoogleMap).GetField("m_strZoom", Instance).SetValue(m_tab, zoom)
        GetType(TabGoogleMap).GetField("m_strCenterLatLng", Instance).SetValue(m_tab, center)
        GetType(TabGoogleMap).GetField("m_strMarkerLatLng", Instance).SetValue(m_tab, marker)
        m_tab.StartTimerRefresh()
        ' The loop pumps messages for 1.5 s, because a Windows Forms timer only ticks through the
        ' message loop.
        Dim tickAfter As Date = Date.Now.AddSeconds(1.5)
        While Date.Now < tickAfter
            Application.DoEvents()
            Thread.Sleep(10)
        End While

        AssertPlace("Washington", marker, center)
        Assert.That(m_map.m_strZoom, [Is].EqualTo(zoom))
        AssertKernelTold(told)
    End Sub

    <Test>
    Public Sub EscapePutsTheStoredAddressBack()
        Open(New OBJGoogleMap())
        m_box.Text = "Somewhere else"
        KeyUp(Keys.Escape)

        Assert.That(m_box.Text, [Is].EqualTo("Washington"))
        AssertKernelTold()
    End Sub

    <Test>
    Public Sub EnterMovesTheMapToAKnownAddressOnce()
        Open(New OBJGoogleMap())
        m_box.Text = "Madrid, ES"
        KeyUp(Keys.Enter)
        ' The second Enter repeats the same address, and the expected output shows only one
        ' Push/Reflect pair.
        KeyUp(Keys.Enter)

        AssertPlace("Madrid, ES", "40.4165,-3.70256", "40.4165,-3.70256")
        AssertKernelTold("PushUndoModifyObject GoogleMap1", "ReflectPropertyChange GoogleMap1")
    End Sub

    <TestCase("Qwertyville", True)>
    <TestCase("Madrid, ES", False)>
    Public Sub AnAddressThatCannotBeGeocodedIsKeptButTheMapStays(ByVal address As String, ByVal serviceUp As Boolean)
        Open(New OBJGoogleMap())
        If Not serviceUp Then Environment.SetEnvironmentVariable("LMGOOGLEMAP_GEOCODE_URL", "http://127.0.0.1:1/")
        m_box.Text = address
        KeyUp(Keys.Enter)

        AssertPlace(address, Washington, Washington)
        ' The undo step is pushed before geocoding, but with no Reflect the marker and center stay
        ' Washington.
        AssertKernelTold("PushUndoModifyObject GoogleMap1")
    End Sub
End Class
