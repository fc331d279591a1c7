' Reads print settings from INI files through the profile API and applies them to a PrintDocument
' and to shared module fields. rechparam_actes_fse loads orientation, margins, font and line
' layout from the verso section, and stores the margins in twips in vmargeh and vmargeg.
' imprimer_croix_avecapercu draws an X offset by those margins, so the parameter routine must run
' first. reimpressionfse_new passes a page event on to the reprint routine.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Compatibility

Partial Module modimp
    ''' <summary>
    ''' Draws an "X" on the page at the position stored under key "s&lt;num&gt;" in the recto
    ''' section, written as "x,y".
    ''' </summary>
    Sub imprimer_croix_avecapercu(ByRef num As Short, ByVal e As PrintPageEventArgs)

        Dim vuni As String = Space(255), voclu As Object
        voclu = GetPrivateProfileString(wsrecto, "s" & CStr(num), "0,0 ", vuni, 250, fisisoinini)

        ' Trim strips the buffer padding, and Left then drops the last character still left, the
        ' terminator the API writes after the value.
        vuni = Trim(vuni)
        vuni = Left(vuni, Len(vuni) - 1)
        voclu = InStr(vuni, ",", CompareMethod.Text)
        ' An empty entry draws nothing.
        If Trim(vuni) = "" Then Exit Sub
        Dim cestapercu As Integer
        ' Drawing is skipped whenever the apercu key in the impressions section of tcecini is 1.
        cestapercu = GetPrivateProfileint("impressions", "apercu", 0, tcecini)
        If cestapercu = 1 Then Exit Sub

        ' Coordinates are split at the first comma and offset by the margins from
        ' rechparam_actes_fse, so that must run first. With "100,200" and margins of 567, the
        ' cross lands at 667,767, divided by rapportimpression like printer_X and printer_Y.
        e.Graphics.DrawString("X", wfont, wpen.Brush, (Left(vuni, voclu - 1) + vmargeg) / rapportimpression, (Right(vuni, Len(vuni) - voclu) + vmargeh) / rapportimpression)
    End Sub
    Sub rechparam_actes_fse(ByVal pd As PrintDocument, ByRef wpen As Pen, ByRef wfont As Font)
        Dim vuni As String = Space(255), voclu As Object
        Dim vorientation As Boolean

        vorientation = GetPrivateProfileint(wsverso, "orientation", 0, fisisoinini) = 1

        ' An orientation of 1 selects portrait with vorientimp 1. Any other value, including a
        ' missing key, selects landscape with vorientimp 2.
        If vorientation Then
            vorientimp = 1
            pd.DefaultPageSettings.Landscape = False
        Else
            vorientimp = 2
            pd.DefaultPageSettings.Landscape = True
        End If

        vuni = Space(255)
        voclu = GetPrivateProfileString(wsverso, "margeh", "0 ", vuni, 250, fisisoinini)
        vuni = Trim(vuni)
        ' Multiplying by 56.7 turns millimetres into twips, and dividing by 14.4 gives the
        ' hundredths of an inch that Margins expects. A setting of 10 gives 567 twips and a top
        ' margin of 39.
        vmargeh = Val(CStr(VB6.Format(Left(vuni, Len(vuni) - 1), "###0.00") * 56.7))
        pd.DefaultPageSettings.Margins.Top = CInt(vmargeh / 14.4)

        vuni = Space(255)
        voclu = GetPrivateProfileString(wsverso, "margeg", "0 ", vuni, 250, fisisoinini)
        vuni = Trim(vuni)
        vmargeg = Val(CStr(VB6.Format(Left(vuni, Len(vuni) - 1), "###0.00") * 56.7))
        pd.DefaultPageSettings.Margins.Left = CInt(vmargeg / 14.4)

        vuni = Space(255)
        voclu = GetPrivateProfileString(wsverso, "police", "Courier New ", vuni, 250, fisisoinini)
        vuni = Trim(vuni)
        policenom = Left(vuni, Len(vuni) - 1)

        vuni = Space(255)
        voclu = GetPrivateProfileString(wsverso, "taille", "9 ", vuni, 250, fisisoinini)
        vuni = Trim(vuni)
        policetaille = Val(Left(vuni, Len(vuni) - 1))

        wfont = New Font(policenom, policetaille, FontStyle.Regular)


        vuni = Space(255)
        voclu = GetPrivateProfileString(wsverso, "nbrligne", "2 ", vuni, 250, fisisoinini)
        vuni = Trim(vuni)
        nblignesfseimp = Val(Left(vuni, Len(vuni) - 1))

        vuni = Space(255)
        voclu = GetPrivateProfileString(wsverso, "interligne", "500 ", vuni, 250, fisisoinini)
        vuni = Trim(vuni)
        interlignesfseimp = Val(Left(vuni, Len(vuni) - 1))

        vuni = Space(255)
        voclu = GetPrivateProfileString(wsverso, "ecartald", "0 ", vuni, 250, fisisoinini)
        vuni = Trim(vuni)
        ecart_ald = Val(Left(vuni, Len(vuni) - 1))

        vuni = Space(255)
        voclu = GetPrivateProfileString(wsverso, "msgpage", "1 ", vuni, 250, fisisoinini)
        vuni = Trim(vuni)
        ' Only the value 1 sets msg_page to -1, which is True in VB. Anything else sets it to 0.
        If UCase(Left(vuni, Len(vuni) - 1)) = "1" Then
            msg_page = -1
        Else
            msg_page = 0
        End If
    End Sub
    ''' <summary>
    ''' The shared impnofse supplies the number to reprint.
    ''' </summary>
    Public Sub reimpressionfse_new(ByVal pd As PrintDocument, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        reimpression_d_une_fse_new(pd, impnofse, ev)
    End Sub
End Module
