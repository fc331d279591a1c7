' Asks the native library for a list of windows and unpacks its text reply into the shared array
' fu32_TabTaskList, which callers read after calling fu32_TaskList. Fields are bounded by
' separator markers and alternate class name then caption, one pair per window. Entries start at
' index 1, and index 0 holds a summary text in both fields.
Option Compare Text
Imports Microsoft.VisualBasic.Compatibility

Module fisuti32DLL
    Private Const FU32_SEPAR As String = "<#F>"
    Declare Function fisuti32_VersionNumber Lib "fisuti32.DLL" () As Integer

    Public Structure fu32_TypeTaskList
        Public pAppCaption As String
        Public pAppClass As String
    End Structure
    Declare Function fisuti32_ListeFenetres Lib "fisuti32.DLL" (ByVal pbuf As String, ByVal lbuf As Integer, ByVal lWithCaptionOnly As Integer, ByVal lAppOnly As Integer) As Integer
    Declare Function fisuti32_DateDePaques Lib "fisuti32.DLL" (ByVal pDateSur10 As String) As Integer
    Public fu32_TabTaskList() As fu32_TypeTaskList

    Function fu32_TaskList() As Integer
        Dim sBuf As New VB6.FixedLengthString(60000)
        Dim value As Integer
        Dim p1 As Integer
        Dim P2 As Integer
        Dim indexTask As Short
        Dim numTache As Short

        ' A negative library result means failure, so zero is returned and the array keeps its
        ' previous contents.
        If (fisuti32_ListeFenetres(sBuf.Value, 60000, -1, -1) < 0) Then Return (0)
        ReDim fu32_TabTaskList(0)
        indexTask = 0
        numTache = 1
        Dim debutClasse As Boolean = False

        p1 = InStr(sBuf.Value, FU32_SEPAR)
        If p1 = 0 Then Return 0

        Do

            ' A field ends only at the next marker, so any text after the last marker is dropped.
            P2 = InStr(p1 + Len(FU32_SEPAR), sBuf.Value, FU32_SEPAR)
            If P2 = 0 Then Exit Do


            ReDim Preserve fu32_TabTaskList(numTache)
            If Not debutClasse Then
                fu32_TabTaskList(numTache).pAppClass = Mid(sBuf.Value, p1 + Len(FU32_SEPAR), P2 - (p1 + Len(FU32_SEPAR)))
                debutClasse = True
            Else
                fu32_TabTaskList(numTache).pAppCaption = Mid(sBuf.Value, p1 + Len(FU32_SEPAR), P2 - (p1 + Len(FU32_SEPAR)))
                debutClasse = False
                ' A window is counted only after its caption is read, so a trailing class without
                ' a caption leaves an uncounted slot.
                numTache += 1
            End If
            p1 = P2

        Loop
        fu32_TabTaskList(0).pAppClass = "La liste des taches a été chargée de fu32_TabTaskList(1) à " + _
                                             "fu32_TabTaskList(" & CStr(numTache - 1) & ")"
        fu32_TabTaskList(0).pAppCaption = fu32_TabTaskList(0).pAppClass
        ' For example, two class/caption pairs leave numTache at 3, so this returns 2.
        Return (numTache - 1)
    End Function
End Module
