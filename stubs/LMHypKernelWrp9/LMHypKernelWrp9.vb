' Stand-in for the host program's kernel assemblies LMHypKernelWrp9 and LMWebCreatorKernelRes9, with
' only the members that the plug-in calls. The kernel writes each call it takes on standard output.
Imports System.Globalization

Namespace Global.LMHypKernelWrp9
    Public Class CLMObject
        Public objectname As String
        Private ReadOnly m_kernel As New CLMKernel()

        Public Sub GetKernel(ByRef kernel As CLMKernel)
            kernel = m_kernel
        End Sub
    End Class

    Public Class CLMKernel
        ' Raised after ReflectPropertyChange, so that the start can show the object's new values.
        Public Event PropertyReflected(ByVal objectname As String)

        Public Sub GetAppliactionLanguage(ByRef language As String)
            language = CultureInfo.CurrentUICulture.Name
            If Not language.Contains("-") Then language = "en-US"
        End Sub

        Public Sub PushUndoModifyObject(ByVal obj As CLMObject, ByVal blnFlag As Boolean)
            Console.WriteLine("PushUndoModifyObject " & obj.objectname)
        End Sub

        Public Sub ReflectPropertyChange(ByVal objectname As String)
            Console.WriteLine("ReflectPropertyChange " & objectname)
            RaiseEvent PropertyReflected(objectname)
        End Sub
    End Class
End Namespace

Namespace Global.LMWebCreatorKernelRes9
    Public Module LMKernelRes
        ' The host translates the controls' texts here; the stand-in leaves them as they are.
        Public Sub LMInitControls(ByVal controls As Control.ControlCollection, ByVal kernel As LMHypKernelWrp9.CLMKernel)
        End Sub
    End Module
End Namespace
