' The start: a stand-in for the host program, doing only its part. It opens the "Google Map" tab
' for one map object in a window, and shows the object's values after each change the tab reflects.
Imports LMGoogleMap
Imports LMHypKernelWrp9

Module Host
    Sub Main()
        Dim obj As New CLMObject With {.objectname = "GoogleMap1"}
        Dim map As New OBJGoogleMap()
        Dim kernel As CLMKernel = Nothing
        obj.GetKernel(kernel)
        AddHandler kernel.PropertyReflected,
            Sub(name) Console.WriteLine("address: " & map.m_strAddress & "; zoom: " & map.m_strZoom &
                                        "; center: " & map.m_strCenterLatLng & "; marker: " & map.m_strMarkerLatLng)

        Dim form As New Form With {.Text = "Google Map", .Size = New Drawing.Size(500, 400)}
        Dim tab As New TabGoogleMap(map, obj) With {.Dock = DockStyle.Fill}
        form.Controls.Add(tab)
        tab.Init()
        Application.Run(form)
    End Sub
End Module
