Namespace Charting
''' <summary>The output window's sizing methods take a DpiScaler.SizeMode, and the window is public (AppLayout keeps its output windows).</summary>
Partial Public Module DpiScaler
End Module
End Namespace
