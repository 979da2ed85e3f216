Option Strict Off
Option Explicit On
Module ModStart
    '-----------------------------------------------------------------------------------------------
    ' mainModule - Setup program
    '-----------------------------------------------------------------------------------------------
    Declare  Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpOperation As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpFile As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpParameters As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Const SW_SHOWNORMAL As Short = 1
    Private Declare Function CreateProcessA Lib "kernel32" (ByVal lpApplicationName As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpCommandLine As String, ByVal lpProcessAttributes As Integer, ByVal lpThreadAttributes As Integer, ByVal bInheritHandles As Integer, ByVal dwCreationFlags As Integer, ByVal lpEnvironment As Integer, ByVal lpCurrentDirectory As Integer, ByRef lpStartupInfo As STARTUPINFO, ByRef lpProcessInformation As PROCESS_INFORMATION) As Integer
	Public Declare Function MsgWaitForMultipleObjects Lib "user32" (ByVal nCount As Integer, ByRef pHandles As Integer, ByVal fWaitAll As Integer, ByVal dwMilliseconds As Integer, ByVal dwWakeMask As Integer) As Integer
	Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
	Public Declare Sub Sleep Lib "kernel32"  (ByVal dwMilliseconds As Integer)
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
	' Window positioning constants
	Private Const SWP_NOMOVE As Integer = &H2
	Private Const SWP_NOSIZE As Integer = &H1
	Private Const SWP_FRAMECHANGED As Integer = &H20
    ' Window Z-order constants
    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2
    ''' <summary>
    ''' Holds the result of the last SetWindowPos call.
    ''' </summary>
    Public Res As Integer
	Declare  Function IsWindow Lib "user32" (ByVal hwnd As Integer) As Integer
	Declare  Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
	Declare  Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
	Declare  Function FindWindow Lib "user32" Alias "FindWindowA" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpClassName As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
	Public Const NORMAL_PRIORITY_CLASS As Short = &H20
	Public Structure PROCESS_INFORMATION
		Dim hProcess As Integer
		Dim hThread As Integer
		Dim dwProcessId As Integer
		Dim dwThreadID As Integer
	End Structure

	Public Const SYNCHRONIZE As Integer = &H100000
	Public Structure STARTUPINFO
		Dim cb As Integer
		<VBFixedString(100),System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr,SizeConst:=100)> Public lpReserved As String
		<VBFixedString(100),System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr,SizeConst:=100)> Public lpDesktop As String
		<VBFixedString(100),System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr,SizeConst:=100)> Public lpTitle As String
		Dim dwX As Integer
		Dim dwY As Integer
		Dim dwXSize As Integer
		Dim dwYSize As Integer
		Dim dwXCountChars As Integer
		Dim dwYCountChars As Integer
		Dim dwFillAttribute As Integer
		Dim dwFlags As Integer
		Dim wShowWindow As Short
		Dim cbReserved2 As Short
		Dim lpReserved2 As Integer
		Dim hStdInput As Integer
		Dim hStdOutput As Integer
		Dim hStdError As Integer
	End Structure

	''' <summary>
	''' With SWP_NOMOVE and SWP_NOSIZE set, the zero position and size are ignored and only the Z
	''' order changes.
	''' </summary>
	Public Sub Form_SH(ByRef hwnd As Integer)
        ' To always display on top:
        Res = SetWindowPos(hwnd, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE Or SWP_FRAMECHANGED)
	End Sub

	Public Sub Form_HH(ByRef hwnd As Integer)
        ' To turn off the Always-display-on-top Windows setting:
        Res = SetWindowPos(hwnd, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE Or SWP_FRAMECHANGED)
	End Sub

	Public Function ExecCmd(ByRef cmdline As String) As Boolean
		'    Executes the given command line as a shelled process
		'    and waits for the process to complete.

		'    Return Values:
		'        True:  Success
		'        False:   Failure

		Dim TO_ As Integer
		Dim proc As PROCESS_INFORMATION
		Dim retval As Boolean
		Dim sa As Integer
		Dim sd As Integer
		Dim start As STARTUPINFO
		Dim ret As Integer
		TO_ = 0
		sa = 0
		sd = 0
		retval = True

		On Error GoTo ps_err

		' CreateProcessA reads cb as the size of the structure.
		start.cb = Len(start)
		' Start the shelled application:
		ret = CreateProcessA(0, cmdline, 0, 0, 1, NORMAL_PRIORITY_CLASS, 0, 0, start, proc)
		If ret = 0 Then
			retval = False
			GoTo ps_exit
		End If
		' The thread handle is not needed; only the process handle is waited on.
		CloseHandle(proc.hThread)

		' Wait for the shelled application to finish:
		Dim Delay As Integer = 100
		Dim Timer As Integer = 0
		Do 
			' Each call waits up to Delay milliseconds for the process.
			' The wake mask is also 0, so only the process handle is tested, and a result of 0
			' means the process has exited.
			ret = MsgWaitForMultipleObjects(1, proc.hProcess, 0, Delay, sa Or sd)
			If ret = TO_ Then
				retval = True
				Exit Do
			End If
			' Lets the form keep handling messages between polls.
			System.Windows.Forms.Application.DoEvents()
			' Timer counts loop passes: 99999 passes of up to Delay milliseconds.
			If Timer = 99999 Then
				' Try to close the process:
				CloseHandle(proc.hProcess)
				retval = False
				' Any error, including this one, jumps to ps_err, so the function returns False.
				Err.Raise(0)
			End If
			Timer = Timer + 1
		Loop 
		' Close the process handle:
		ret = CloseHandle(proc.hProcess)
ps_exit: 
		ExecCmd = retval
		Exit Function

ps_err: 
		retval = False
		Resume ps_exit
	End Function

	Public Sub Main_Renamed()
		' A null verb runs the file's default action. "Install.htm" is a relative path, so it is
		' found from the current directory.
		ShellExecute(0, vbNullString, "Install.htm", vbNullString, "", SW_SHOWNORMAL)
	End Sub
End Module
