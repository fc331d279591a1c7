' Reads a file's four-part file version and formats it as text. VersionInfo returns all zeros when
' the file does not exist. Otherwise it copies the major, minor, build and private parts from the
' file's version resource into tVersionInfo. VersionToString then joins only the first three parts
' with dots.
Option Strict Off
Option Explicit On

Module modVersion
	
	Private Structure VERINFO
		<VBFixedArray(8)> Public Ignore() As Byte
		Dim FileVerPart2 As Short
		Dim FileVerPart1 As Short
		Dim FileVerPart4 As Short
		Dim FileVerPart3 As Short
		Dim ProductVerPart2 As Short
		Dim ProductVerPart1 As Short
		Dim ProductVerPart4 As Short
		Dim ProductVerPart3 As Short
		Dim FileFlagsMask As Integer
		Dim FileFlags As Integer
		Dim FileOS As Integer
		Dim FileType As Integer
		Dim FileSubtype As Integer
		<VBFixedArray(8)> Public Ignored() As Byte
		
		Public Sub Initialize()
			ReDim Ignore(8)
			ReDim Ignored(8)
		End Sub
	End Structure
	
	Private Declare Ansi Function GetFileVersionInfoSize Lib "version.dll" Alias "GetFileVersionInfoSizeA" (ByVal strFilename As String, ByRef lVerHandle As Integer) As Integer
	Private Declare Ansi Function GetFileVersionInfo Lib "version.dll" Alias "GetFileVersionInfoA" (ByVal strFilename As String, ByVal lVerHandle As Integer, ByVal lcbSize As Integer, ByRef lpvData As Byte) As Integer
	Private Declare Ansi Function VerQueryValue Lib "version.dll" Alias "VerQueryValueA" (ByRef lpvVerData As Byte, ByVal lpszSubBlock As String, ByRef lplpBuf As Integer, ByRef lpcb As Integer) As Integer
	Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef pDest As VERINFO, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByVal pSource As String, ByVal ByteLen As Integer)
	
	''' <summary>
	''' Holds the version parts in the order major, minor, build, private, as VersionInfo fills
	''' them.
	''' </summary>
	Public Structure tVersionInfo
		Dim v1 As Integer
		Dim v2 As Integer
		Dim v3 As Integer
		Dim v4 As Integer
	End Structure
	
	
	Public Function VersionInfo(ByRef sFile As String) As tVersionInfo
		
		' A missing file gives 0.0.0 from VersionToString, the same as a file whose version is
		' zero.
		If Not System.IO.File.Exists(sFile) Then
			VersionInfo.v1 = 0
			VersionInfo.v2 = 0
			VersionInfo.v3 = 0
			VersionInfo.v4 = 0
			Exit Function
		End If
		
		' A file with no version resource yields zero for every part.
		Dim iR As FileVersionInfo = FileVersionInfo.GetVersionInfo(sFile)
		
		VersionInfo.v1 = iR.FileMajorPart
		VersionInfo.v2 = iR.FileMinorPart
		VersionInfo.v3 = iR.FileBuildPart
		VersionInfo.v4 = iR.FilePrivatePart
	End Function
	
	Public Function VersionToString(ByRef sVer As tVersionInfo) As String
		' Parts 2, 5, 7, 13 give "2.5.7", because the private part v4 is left out.
		VersionToString = CStr(sVer.v1) & "." & CStr(sVer.v2) & "." & CStr(sVer.v3)
	End Function
End Module
