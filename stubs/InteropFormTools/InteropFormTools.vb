' Stand-in for the Interop Forms Toolkit (Microsoft.InteropFormTools), which is not to be had here.
' It holds only the members that lorsadex_Report_001 calls: COM registration of an ActiveX control
' in the registry, OLE colour conversions and the focus helpers of a hosted user control.
Imports System.Windows.Forms

Namespace Microsoft.InteropFormTools

    Public NotInheritable Class ComRegistration

        Private Sub New()
        End Sub

        Private Shared Function ClassKey(ByVal t As System.Type) As String
            Return "Software\Classes\CLSID\{" & t.GUID.ToString().ToUpperInvariant() & "}"
        End Function

        Public Shared Sub RegisterControl(ByVal t As System.Type)
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ClassKey(t))
                key.SetValue("", t.FullName)
                key.CreateSubKey("Control").Close()
                key.CreateSubKey("Implemented Categories\{40FC6ED4-2438-11CF-A3DB-080036F12502}").Close()
                Using server As Microsoft.Win32.RegistryKey = key.CreateSubKey("InprocServer32")
                    server.SetValue("", "mscoree.dll")
                    server.SetValue("Class", t.FullName)
                    server.SetValue("Assembly", t.Assembly.FullName)
                    server.SetValue("ThreadingModel", "Apartment")
                End Using
                key.CreateSubKey("MiscStatus").SetValue("", "131457")
            End Using
        End Sub

        Public Shared Sub UnregisterControl(ByVal t As System.Type)
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(ClassKey(t), False)
        End Sub

    End Class

    Public NotInheritable Class ActiveXControlHelpers

        Private Sub New()
        End Sub

        Public Shared Function GetOleColorFromColor(ByVal color As System.Drawing.Color) As Integer
            Return System.Drawing.ColorTranslator.ToOle(color)
        End Function

        ''' <summary>The Windows system colours by index, as an OLE colour with the high bit set names them.</summary>
        Private Shared ReadOnly SystemColorNames() As String = {"ScrollBar", "Desktop", "ActiveCaption", "InactiveCaption", "Menu", "Window", "WindowFrame", "MenuText", "WindowText",
            "ActiveCaptionText", "ActiveBorder", "InactiveBorder", "AppWorkspace", "Highlight", "HighlightText", "Control", "ControlDark", "GrayText", "ControlText",
            "InactiveCaptionText", "ControlLightLight", "ControlDarkDark", "ControlLight", "InfoText", "Info", "", "HotTrack", "GradientActiveCaption",
            "GradientInactiveCaption", "MenuHighlight", "MenuBar"}

        Public Shared Function GetColorFromOleColor(ByVal oleColor As Integer) As System.Drawing.Color
            If oleColor < 0 Then Return System.Drawing.Color.FromName(SystemColorNames(oleColor And &HFF))
            Return System.Drawing.ColorTranslator.FromOle(oleColor)
        End Function

        ''' <summary>Hooks the handler to focus leaving the control and every control it holds.</summary>
        Public Shared Sub WireUpHandlers(ByVal ctl As Control, ByVal handler As System.EventHandler)
            If ctl Is Nothing Then Return
            AddHandler ctl.LostFocus, handler
            For Each child As Control In ctl.Controls
                WireUpHandlers(child, handler)
            Next
        End Sub

        ''' <summary>Raises Leave, Validating and Validated on the user control once focus has left it.</summary>
        Public Shared Sub HandleFocus(ByVal f As UserControl)
            If f.ContainsFocus Then Return
            Dim raise = Sub(name As String, e As System.EventArgs) GetType(Control).GetMethod(name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).Invoke(f, New Object() {e})
            raise("OnLeave", System.EventArgs.Empty)
            If f.CausesValidation Then
                Dim ev As New System.ComponentModel.CancelEventArgs()
                raise("OnValidating", ev)
                If Not ev.Cancel Then raise("OnValidated", System.EventArgs.Empty)
            End If
        End Sub

    End Class

End Namespace
