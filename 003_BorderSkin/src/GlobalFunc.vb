' Wraps Win32 window calls so a window handle can be queried for its owning process name, title,
' class name, icon and screen rectangle, checked for or raised to the foreground, and the current
' process's working set trimmed. Each helper is stateless and calls straight into the WinAPI
' declarations.
Option Compare Text
Imports System.Drawing
Imports System.Text
Imports System.Diagnostics

Public Module GlobalFunc

	Public Function WinGetProcessName(ByVal hWnd As IntPtr) As String
		Dim processID As Integer
		WinAPI.GetWindowThreadProcessId(hWnd, processID)
		' GetProcessById throws if the window's process has already exited or the handle gave no
		' process ID.
		Dim proc As Process = Process.GetProcessById(processID)
		Return proc.ProcessName
	End Function

	Function WinActive(ByVal hWnd As IntPtr) As Boolean
		Return WinAPI.GetForegroundWindow() = hWnd
	End Function

	Sub WinActivate(ByVal hWnd As IntPtr)
		WinAPI.SetWindowPos(hWnd, IntPtr.Zero, 0, 0, 0, 0, &H607UI)
	End Sub

	Function WinGetTitle(ByVal hWnd As IntPtr) As String
		' Titles longer than the 4096-character buffer come back truncated.
		Dim buf As New StringBuilder(4096)
		WinAPI.GetWindowText(hWnd, buf, buf.Capacity)
		Return buf.ToString
	End Function

	Function WinGetIcon(ByVal hWnd As IntPtr) As Icon
		Dim hIcon As IntPtr = WinAPI.SendMessage(hWnd, WinAPI.WM_GETICON, IntPtr.Zero, IntPtr.Zero)

		' The first non-zero handle wins: window small icon, then big icon, then class small icon,
		' then drag icon.
		If hIcon = IntPtr.Zero Then hIcon = WinAPI.SendMessage(hWnd, WinAPI.WM_GETICON, New IntPtr(WinAPI.ICON_BIG), IntPtr.Zero)
		' -34 = GCL_HICONSM
		If hIcon = IntPtr.Zero Then hIcon = WinAPI.GetClassLong(hWnd, -34)
		If hIcon = IntPtr.Zero Then hIcon = WinAPI.SendMessage(hWnd, WinAPI.WM_QUERYDRAGICON, New IntPtr(WinAPI.ICON_BIG), IntPtr.Zero)

		If Not hIcon = IntPtr.Zero Then
			Return Icon.FromHandle(hIcon)
		Else
			Return Nothing
		End If
	End Function

	Function WinGetClassName(ByVal hWnd As IntPtr) As String
		Dim buf As New StringBuilder(4096)
		WinAPI.GetClassName(hWnd, buf, buf.Capacity)
		Return buf.ToString
	End Function

	Function WinGetRect(ByVal hWnd As IntPtr) As WinAPI.Rect
		Dim rc As WinAPI.Rect
		WinAPI.GetWindowRect(hWnd, rc)
		Return rc
	End Function

	Sub ClearMemory()
		' Clear working set
		Dim MEM_FLUSH As IntPtr = New IntPtr(-1)
		' A handle of -1 is the pseudo-handle for the calling process.
		WinAPI.EmptyWorkingSet(MEM_FLUSH)
	End Sub

End Module
