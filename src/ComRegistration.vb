Imports Microsoft.Win32
Imports System.Runtime.InteropServices

''' <summary>
''' Writes and removes the keys by which COM hosts know an ActiveX control.
''' </summary>
Friend Module ComRegistration

    ''' <summary>
    ''' Builds the key under HKEY_CLASSES_ROOT from the type's GUID in braced form, so registering
    ''' and unregistering address the same key.
    ''' </summary>
    Private Function ClassKey(ByVal t As Type) As String
        Return "CLSID\" & t.GUID.ToString("B")
    End Function

    Public Sub RegisterControl(ByVal t As Type)
        Using key As RegistryKey = Registry.ClassesRoot.CreateSubKey(ClassKey(t))
            key.CreateSubKey("Control").Close()
            ' OLEMISC_RECOMPOSEONRESIZE, CANTLINKINSIDE, INSIDEOUT, ACTIVATEWHENVISIBLE, SETCLIENTSITEFIRST
            key.CreateSubKey("MiscStatus").SetValue("", "131457")
            ' The TypeLib value is the assembly's GuidAttribute in braces; the index (0) throws if
            ' the assembly carries no such attribute.
            key.CreateSubKey("TypeLib").SetValue("", "{" & CType(t.Assembly.GetCustomAttributes(GetType(GuidAttribute), False)(0), GuidAttribute).Value & "}")
            Dim version As Version = t.Assembly.GetName().Version
            key.CreateSubKey("Version").SetValue("", version.Major & "." & version.Minor)
        End Using
    End Sub

    Public Sub UnregisterControl(ByVal t As Type)
        ' Passing False lets unregistering a never-registered control finish without an exception.
        Registry.ClassesRoot.DeleteSubKeyTree(ClassKey(t), False)
    End Sub

End Module
