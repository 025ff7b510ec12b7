Namespace Charting
''' <summary>
''' Sizes windows, controls and images for the screen's DPI (96 is the designed size), and reads and
''' writes the program's settings in the current user's part of the registry, under the program's
''' key (ReportSettings.Registry_Renlevo, as RegistryValueReader reads it).
''' </summary>
Partial Module DpiScaler

    ''' <summary>
    ''' Where a setting belongs. The callers name it after what they store; every scope lives in the
    ''' current user's part of the registry (RegistryValueReader's hive 0).
    ''' </summary>
    Public Enum ConfigScope
        CurrentUser = 0
        User = 0
        General = 0
        Standard = 0
        Default2 = 0
        FormLayout = 0
        FormState = 0
        FormLevel = 0
        AppLevel = 0
        App_Website_PurchaseURL = 0
    End Enum

    Private _factor As Double = 0

    ''' <summary>The screen's DPI divided by 96; 1 where the screen cannot be asked.</summary>
    Public ReadOnly Property DpiFactor As Double
        Get
            If _factor = 0 Then
                Try
                    Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
                        _factor = g.DpiX / 96.0
                    End Using
                Catch ex As Exception
                    _factor = 1
                End Try
                If _factor <= 0 Then _factor = 1
            End If
            Return _factor
        End Get
    End Property

#Region " Scaling "
    ''' <summary>A length designed at 96 DPI, in pixels of this screen.</summary>
    Public Function ScaleHeight(ByVal value As Integer) As Integer
        Return CInt(Math.Round(value * DpiFactor))
    End Function

    Public Function ScaleByDpi(ByVal value As Double) As Integer
        Return CInt(Math.Round(value * DpiFactor))
    End Function

    ''' <summary>A length in pixels of this screen, back at 96 DPI (what the files store).</summary>
    Public Function UnscaleByDpi(ByVal value As Double) As Double
        Return value / DpiFactor
    End Function

    Public Function ToStandardDpi(ByVal value As Double) As Double
        Return UnscaleByDpi(value)
    End Function

    ''' <summary>
    ''' A copy of the image resized by factor, and by the screen's DPI factor too when byDpi is set.
    ''' Nothing stays Nothing.
    ''' </summary>
    Public Function ResizeImage(ByVal img As System.Drawing.Image, ByVal factor As Double, ByVal byDpi As Boolean) As System.Drawing.Image
        If img Is Nothing Then Return Nothing
        Dim f As Double = factor
        If byDpi Then f *= DpiFactor
        If f = 1 Then Return img
        Dim w As Integer = Math.Max(1, CInt(Math.Round(img.Width * f)))
        Dim h As Integer = Math.Max(1, CInt(Math.Round(img.Height * f)))
        Dim bmp As New System.Drawing.Bitmap(w, h)
        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(img, 0, 0, w, h)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Scales the form and its controls from their designed size (96 DPI) to this screen. The
    ''' callers' flag does not change the scaling.
    ''' </summary>
    Public Sub ScaleForm(ByVal frm As Form, ByVal flag As Boolean)
        If DpiFactor <> 1 Then frm.Scale(New System.Drawing.SizeF(CSng(DpiFactor), CSng(DpiFactor)))
    End Sub

    ''' <summary>Scales the controls inside a panel (not the panel itself) to this screen.</summary>
    Public Sub ScaleControls(ByVal container As Control)
        If DpiFactor = 1 Then Return
        For Each c As Control In container.Controls
            c.Scale(New System.Drawing.SizeF(CSng(DpiFactor), CSng(DpiFactor)))
        Next
    End Sub

    Public Sub ScalePanel(ByVal container As Control)
        ScaleControls(container)
    End Sub
    Public Sub SetTab_ImageButtonPos(ByVal container As Control)
        ScaleControls(container)
    End Sub
#End Region

#Region " Form size "
    ''' <summary>
    ''' Gives the form the size stored by SaveFormLayout under its name and tag (at 96 DPI), or the
    ''' given size, and the given smallest size, both scaled to this screen.
    ''' </summary>
    Public Sub SetFormSize(ByVal frm As Form, ByVal width As Integer, ByVal height As Integer, ByVal minWidth As Integer, ByVal minHeight As Integer, ByVal tag As String)
        frm.MinimumSize = New System.Drawing.Size(ScaleHeight(minWidth), ScaleHeight(minHeight))
        Dim w As Integer = CInt(Val(ReadSetting(ConfigScope.FormLayout, frm.Name & tag, NameOf(frm.Width), CStr(width), 500)))
        Dim h As Integer = CInt(Val(ReadSetting(ConfigScope.FormLayout, frm.Name & tag, NameOf(frm.Height), CStr(height), 500)))
        frm.Size = New System.Drawing.Size(ScaleHeight(Math.Max(w, minWidth)), ScaleHeight(Math.Max(h, minHeight)))
    End Sub

    Public Sub PosControlsY(ByVal frm As Form, ByVal width As Integer, ByVal height As Integer, ByVal minWidth As Integer, ByVal minHeight As Integer, ByVal tag As String)
        SetFormSize(frm, width, height, minWidth, minHeight, tag)
    End Sub

    Public Sub RestoreFormBounds(ByVal frm As Form, ByVal width As Integer, ByVal height As Integer, ByVal minWidth As Integer, ByVal minHeight As Integer, ByVal tag As String)
        SetFormSize(frm, width, height, minWidth, minHeight, tag)
    End Sub

    ''' <summary>Stores the form's size (its normal size when it is maximized), at 96 DPI.</summary>
    Public Sub SaveFormLayout(ByVal frm As Form, ByVal tag As String)
        Dim s As System.Drawing.Size = If(frm.WindowState = FormWindowState.Normal, frm.Size, frm.RestoreBounds.Size)
        WriteSetting(ConfigScope.FormLayout, frm.Name & tag, NameOf(frm.Width), CStr(CInt(UnscaleByDpi(s.Width))), True)
        WriteSetting(ConfigScope.FormLayout, frm.Name & tag, NameOf(frm.Height), CStr(CInt(UnscaleByDpi(s.Height))), True)
    End Sub

    Public Sub UnloadForm(ByVal frm As Form)
        SaveFormLayout(frm, "")
    End Sub
#End Region

#Region " Settings "
    Private Function SettingsKeyName(ByVal section As String) As String
        Return ReportSettings.Registry_Renlevo & StringTable2.GetText(148695) & section & StringTable2.GetText(148695)
    End Function

    ''' <summary>
    ''' A stored setting, at most maxLength - 1 characters long; the default when the setting or its
    ''' section is not there.
    ''' </summary>
    Public Function ReadSetting(ByVal scope As ConfigScope, ByVal section As String, ByVal key As String, ByVal defaultValue As Object, ByVal maxLength As Integer) As String
        Dim value As String = CStr(defaultValue)
        Try
            Using k As Microsoft.Win32.RegistryKey = AppContext.RegistryAccess.Registry.CurrentUser.OpenSubKey(SettingsKeyName(section))
                If k IsNot Nothing Then value = CStr(k.GetValue(key, value))
            End Using
        Catch ex As Exception
        End Try
        If value IsNot Nothing AndAlso value.Length > maxLength - 1 Then value = Strings.Left(value, maxLength - 1)
        Return value
    End Function

    Public Function ReadKey(ByVal scope As ConfigScope, ByVal section As String, ByVal key As String, ByVal defaultValue As Object, ByVal maxLength As Integer) As String
        Return ReadSetting(scope, section, key, defaultValue, maxLength)
    End Function

    Public Function GetSetting(ByVal scope As ConfigScope, ByVal section As String, ByVal key As String, ByVal defaultValue As Object, ByVal maxLength As Integer) As String
        Return ReadSetting(scope, section, key, defaultValue, maxLength)
    End Function

    Public Function GetVarSetting(ByVal scope As ConfigScope, ByVal section As String, ByVal key As String, ByVal defaultValue As Object, ByVal maxLength As Integer) As String
        Return ReadSetting(scope, section, key, defaultValue, maxLength)
    End Function

    ''' <summary>Stores a setting; the section's key is made when it is not there.</summary>
    Public Sub WriteSetting(ByVal scope As ConfigScope, ByVal section As String, ByVal key As String, ByVal value As String, ByVal create As Boolean)
        Try
            Using k As Microsoft.Win32.RegistryKey = AppContext.RegistryAccess.Registry.CurrentUser.CreateSubKey(SettingsKeyName(section))
                k.SetValue(key, If(value, ""))
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SaveSetting(ByVal scope As ConfigScope, ByVal section As String, ByVal key As String, ByVal value As String, ByVal create As Boolean)
        WriteSetting(scope, section, key, value, create)
    End Sub

    Public Sub SaveVarSetting(ByVal scope As ConfigScope, ByVal section As String, ByVal key As String, ByVal value As String, ByVal create As Boolean)
        WriteSetting(scope, section, key, value, create)
    End Sub

    Public Sub SaveRENLEVO_FormSize(ByVal scope As ConfigScope, ByVal section As String, ByVal key As String, ByVal value As String, ByVal create As Boolean)
        WriteSetting(scope, section, key, value, create)
    End Sub

    Public Sub GowebSite(ByVal scope As ConfigScope, ByVal section As String, ByVal key As String, ByVal value As String, ByVal create As Boolean)
        WriteSetting(scope, section, key, value, create)
    End Sub

    ''' <summary>
    ''' Reads key in [section] of an INI file into buffer (at most size - 1 characters) and returns
    ''' the count copied; defaultValue when the file, the section or the key is not there.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByRef buffer As String, ByVal size As Integer, ByVal fileName As String) As Integer
        Dim value As String = defaultValue
        If IO.File.Exists(fileName) Then
            Dim inSection As Boolean = False
            For Each line As String In IO.File.ReadAllLines(fileName)
                Dim t As String = line.Trim()
                If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                    inSection = String.Equals(t.Substring(1, t.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
                ElseIf inSection AndAlso t.Contains("=") Then
                    Dim p As Integer = t.IndexOf("="c)
                    If String.Equals(t.Substring(0, p).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                        value = t.Substring(p + 1).Trim()
                        Exit For
                    End If
                End If
            Next
        End If
        If value.Length > size - 1 Then value = value.Substring(0, size - 1)
        buffer = value & If(buffer.Length > value.Length, buffer.Substring(value.Length), "")
        Return value.Length
    End Function
#End Region

End Module
End Namespace
