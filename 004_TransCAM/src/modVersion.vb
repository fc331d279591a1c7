Option Compare Text
Module modVersion
    ''' <summary>
    ''' Each 32-bit version field stores its low word first, so Part2 precedes Part1 in this layout.
    ''' </summary>
    Private Structure VERINFO
        <VBFixedArray(8)> Dim Ignore() As Byte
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
        <VBFixedArray(8)> Dim Ignored() As Byte
        ''' <summary>
        ''' The fixed arrays are Nothing until this allocates them.
        ''' </summary>
        Public Sub Initialize()
            ReDim Ignore(8)
            ReDim Ignored(8)
        End Sub
    End Structure

    Public Structure tVersionInfo
        Dim v1 As Short
        Dim v2 As Short
        Dim v3 As Short
        Dim v4 As Short
    End Structure

    Private Declare Function GetFileVersionInfoSize Lib "version.dll" _
       Alias "GetFileVersionInfoSizeA" _
       (ByVal strFilename As String, _
           ByRef lVerHandle As Integer) As Integer

    Private Declare Function GetFileVersionInfo Lib "version.dll" _
       Alias "GetFileVersionInfoA" _
       (ByVal strFilename As String, _
           ByVal lVerHandle As Integer, _
           ByVal lcbSize As Integer, _
           ByRef lpvData As Byte) As Integer

    Private Declare Function VerQueryValue Lib "version.dll" _
       Alias "VerQueryValueA" _
          (ByRef lpvVerData As Byte, _
           ByVal lpszSubBlock As String, _
           ByRef lplpBuf As Integer, ByRef lpcb As Integer) As Integer

    Private Declare Sub CopyMemory Lib "kernel32" _
       Alias "RtlMoveMemory" _
       (ByRef pDest As VERINFO, _
           <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByRef pSource As String, _
           ByVal ByteLen As Integer)


    Public Function VersionInfo(ByRef sFile As String) As tVersionInfo
        Dim fvi As FileVersionInfo

        Dim ret As tVersionInfo

        ' File.Exists also returns False for an empty or invalid path, or one the caller cannot
        ' access, so all of these fall into the zero branch.
        If Not System.IO.File.Exists(sFile) Then
            ret.v1 = 0
            ret.v2 = 0
            ret.v3 = 0
            ret.v4 = 0
        Else
            fvi = FileVersionInfo.GetVersionInfo(sFile)
            ' Each part arrives as an Integer and is narrowed into a Short field, so a part above
            ' 32767 raises an overflow exception rather than wrapping.
            ret.v1 = fvi.FileMajorPart
            ret.v2 = fvi.FileMinorPart
            ret.v3 = fvi.FileBuildPart
            ret.v4 = fvi.FilePrivatePart
        End If
        ' The structure is returned by value, so callers get their own copy of the four parts.
        VersionInfo = ret
    End Function

    Public Function VersionToString(ByRef sVer As tVersionInfo) As String
        VersionToString = sVer.v1 & "." & sVer.v2 & "." & sVer.v3

    End Function

End Module
