' Diagnostic helpers shared through module-level state: DiagLog appends or rewrites the text file
' named by DiagFichier, CompterFichiers walks a folder tree to count files and subfolders while
' showing progress on FormDiag, and CalculerEspaceLibre turns disk-space figures into kilobyte,
' megabyte and gigabyte values. DiagFichier must be set before DiagLog is called.
Option Compare Text
Option Explicit On
Module ModuleDiag
    Public DiagBuffer As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(65000)
    Public DiagEtat As Short
    Public DiagNbMsg As Integer
    Public DiagNoCps As String
    Public DiagCleCps As String
    Public DiagFichier As String
    ''' <summary>
    ''' Uses the fixed file number 1 and closes it on every path, so that number must not be open
    ''' elsewhere when this runs.
    ''' </summary>
    Public Sub DiagLog(ByRef effacer As Boolean, ByRef msg As String, ByRef crlf As Boolean)
        On Error GoTo debugexceptionhandler


        ' True truncates the log, False appends.
        If effacer Then
            FileOpen(1, DiagFichier, OpenMode.Output, OpenAccess.Default, OpenShare.Default)
        Else
            FileOpen(1, DiagFichier, OpenMode.Append, OpenAccess.Default, OpenShare.Default)
        End If
        If crlf Then
            PrintLine(1, msg)
        Else
            Print(1, msg)
        End If
        FileClose(1)



        Exit Sub

debugexceptionhandler:
        ' If the write fails, the message still reaches the debug output with a date and time.
        Debug.Print(Today & " " & TimeOfDay & " :  " & Trim(msg))
        FileClose(1)

    End Sub

    ''' <summary>
    ''' Each subfolder is counted by the caller before recursion, so every early exit or error
    ''' decrements nbdir to undo that count.
    ''' </summary>
    Public Sub CompterFichiers(ByRef p As String, ByRef nbfic As Integer, ByRef nbdir As Integer)
        Dim fic As String
        Dim dossier As String
        Dim tabdir() As String
        Dim nbdirprevious As Integer
        Dim attr As System.IO.FileAttributes

        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        On Error GoTo GestionErreurs

        ' Dir with the Directory attribute can also return plain files; those end up here and are
        ' uncounted.
        If System.IO.File.Exists(p) Then
            attr = New System.IO.FileInfo(p).Attributes
            If (attr And IO.FileAttributes.Directory) = IO.FileAttributes.Directory Then
            Else
                nbdir = nbdir - 1
                Exit Sub
            End If
        End If

        dossier = p
        If Right(dossier, 1) <> "\" Then
            dossier = dossier & "\"
        End If
        FormDiag.Label1.Text = "Comptage des fichier du dossier " & p


        Dim i As Integer
        Dim nbsd As Integer
        nbsd = 0
        Dim d As String

        d = Dir(dossier, FileAttribute.Directory)
        If Len(d) = 0 Then
            nbdir = nbdir - 1
            Exit Sub
        End If
        ' Names are stored before recursing because Dir() keeps one search state, and a nested Dir
        ' call would reset it. tabdir is filled from index 1.
        Do While Len(d) > 0
            If (d <> ".") And (d <> "..") Then
                nbsd = nbsd + 1
                ReDim Preserve tabdir(nbsd)
                tabdir(nbsd) = d
            End If
            d = Dir()
        Loop

        For i = 1 To nbsd
            nbdir = nbdir + 1
            CompterFichiers(dossier & tabdir(i), nbfic, nbdir)
        Next i

        fic = Dir(dossier, FileAttribute.Normal + FileAttribute.ReadOnly + FileAttribute.Hidden + FileAttribute.System + FileAttribute.Archive)

        Do While Len(fic) > 0
            nbfic = nbfic + 1
            fic = Dir()
        Loop

        Exit Sub

GestionErreurs:
        nbdir = nbdir - 1


    End Sub
    Public Function CalculerEspaceLibre( _
ByRef lettredisque As String, _
ByRef Klibre As Double, _
ByRef Mlibre As Double, _
ByRef Glibre As Double, _
ByRef Ktotal As Double, _
ByRef Mtotal As Double, _
ByRef Gtotal As Double _
 ) As Boolean

        Dim LpFreeBytesAvailable As Integer
        Dim TotNumberOfBytes As Integer
        Dim TotNumberOfFreeBytes As Integer
        Dim LpTotalNumberOfBytes As Integer
        Dim lngReturnvalue As Integer

        On Error GoTo GestionErreurs

        ' Only the drive letter is used, so "Data" becomes "D:\".
        lngReturnvalue = GetDiskFreeSpace(Left(lettredisque, 1) & ":\", LpFreeBytesAvailable, TotNumberOfBytes, TotNumberOfFreeBytes, LpTotalNumberOfBytes)

        ' For example, outputs 8, 512 and 1000 give 8 × 512 × 1000 / 1024 = 4000 free kilobytes.
        Klibre = Format((CDbl(LpFreeBytesAvailable * TotNumberOfBytes)) * (TotNumberOfFreeBytes / 1024), "0")
        Ktotal = Format((CDbl(LpFreeBytesAvailable * TotNumberOfBytes)) * (LpTotalNumberOfBytes / 1024), "0")
        Mlibre = Format(Klibre / 1024, "0.00")
        Mtotal = Format(Ktotal / 1024, "0.00")
        Glibre = Format(Mlibre / 1024, "0.00")
        Gtotal = Format(Mtotal / 1024, "0.00")

        ' The result is True only when the call returns 1. The size values are set even when it
        ' returns something else.
        CalculerEspaceLibre = IIf(lngReturnvalue = 1, True, False)
        Debug.Print( _
   CalculerEspaceLibre & "      " & Left(lettredisque, 1) & ":\      " & _
  Glibre & "/" & Gtotal & "      " & Mlibre & "/" & Mtotal & "      " & _
  Klibre & "/" & Ktotal)

        Exit Function

GestionErreurs:

        CalculerEspaceLibre = False
    End Function

End Module
