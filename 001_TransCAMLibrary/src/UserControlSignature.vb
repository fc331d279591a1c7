''' <summary>
''' PictureBox that captures a handwritten signature from mouse drags or a pen pad. Each stroke is
''' drawn both on screen and into the bmp bitmap, which Paint redraws. When the control becomes
''' visible, it starts the pad and allocates bmp. Pad packets are scaled from pad axes to control
''' size and, like mouse moves, go through addPoint, which moves to the UI thread and joins the
''' previous point to the new one. The pad handler and its tested flag are Shared, so all instances
''' use one pad, opened at the size of the first visible instance. When redimensionner is set,
''' clicks apply smallRect or bigRect according to estPetit.
''' </summary>
Public Class UserControlSignature

    Inherits System.Windows.Forms.PictureBox

    ''' <summary>
    ''' The value (-1,-1) marks that no stroke is in progress, so the next point starts a new line
    ''' instead of joining the last one.
    ''' </summary>
    Private PreviousPoint As System.Drawing.Point
    Private ThePen As New System.Drawing.Pen(System.Drawing.Color.Black)
    ''' <summary>
    ''' Backing image that keeps every stroke; Paint stretches it over the control, and effacer
    ''' replaces it.
    ''' </summary>
    Public bmp As Bitmap = Nothing
    Public Event reduit()
    Public redimensionner As Boolean = False
    Public estPetit As Boolean = True
    Public smallRect As Rectangle
    Public bigRect As Rectangle
    ''' <summary>
    ''' Set when the control shrinks to smallRect, so the first point drawn afterwards clears the
    ''' image.
    ''' </summary>
    Private beforeDraw As Boolean = False
    ''' <summary>
    ''' Set by every drawn point and by effacer; nothing in this class resets it.
    ''' </summary>
    Public modifie As Boolean = False
    ''' <summary>
    ''' While True, pen-down packets from the pad are ignored; initializePad sets it back to False.
    ''' </summary>
    Public mouseControl As Boolean = False
    ''' <summary>
    ''' The pad is opened only once per process. After a failed open or close, padHandler stays
    ''' Nothing and later calls do not retry.
    ''' </summary>
    Public Shared padTeste As Boolean = False
    Public Shared padHandler As LordeRia.XpPenPad = Nothing

    'initialisation du pad
    Public Sub initializePad()
        If padTeste Then
            If padHandler IsNot Nothing Then
                ' The pad holds a single delegate, so assigning it routes pad data to the most
                ' recently shown instance only.
                padHandler.SignatureEvent = New LordeRia.XpPenPad.SignatureDataEventHandler(AddressOf padHandler_SignatureDataEventHandler)
            End If
        Else
            'première tentative d'initialisation du pad
            padHandler = New LordeRia.XpPenPad()
            ' The pad is opened with this control's size; if opening fails, the handler is dropped
            ' and only the mouse draws.
            If padHandler.openPad(Me.Width, Me.Height) Then
                padHandler.SignatureEvent = New LordeRia.XpPenPad.SignatureDataEventHandler(AddressOf padHandler_SignatureDataEventHandler)
            Else
                padHandler = Nothing
            End If
            padTeste = True
        End If
        mouseControl = False
    End Sub

    'Lorsque la tablette graphique envoi de nouvelles données
    ' qu'on utilise pour dessiner sur notre PictureBox
    Private Sub padHandler_SignatureDataEventHandler(packet As SignAPI.DATAPACKET)
        If packet.eventtype = SignAPI.EventType.PACKET_DATA Then
            If packet.penstatus = SignAPI.PenStatus.PACKET_PENDOWN And Not mouseControl Then
                ' Scales pad axes to pixels. For example, a width of 400 and axisX.max of 20000
                ' give 0.02, so packet.x of 10000 lands at x 200.
                Dim coefX As Single = (Me.Width) * 1.0F / padHandler.DevInfo.axisX.max
                Dim coefY As Single = (Me.Height) * 1.0F / padHandler.DevInfo.axisY.max
                Dim padPoint As New Point(CInt(packet.x * coefX), CInt(packet.y * coefY))
                ' Pen width grows with pressure: full pressure gives 2 and half gives 1. A
                ' pressure of 0 gives width 0, which makes addPoint use the default pen.
                addPoint(padPoint, CSng(packet.pressure * 2.0 / padHandler.DevInfo.pressure))
            ElseIf packet.penstatus = SignAPI.PenStatus.PACKET_PENUP Then
                ' Lifting the pen resets the marker, so the next stroke does not connect to this
                ' one.
                PreviousPoint = New Point(-1, -1)
            End If
        End If
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseClick
        If redimensionner Then
            'redimensionner
            If estPetit Then
                ' Only the bounds change here; the bitmap is cleared later, on the first drawn
                ' point.
                SetBounds(smallRect.X, smallRect.Y, smallRect.Width, smallRect.Height)
                beforeDraw = True
            Else
                beforeDraw = False
                ' The image is shown and reduit is raised only when a bitmap already exists.
                If bmp IsNot Nothing Then
                    BackgroundImage = bmp
                    RaiseEvent reduit()
                End If
                SetBounds(bigRect.X, bigRect.Y, bigRect.Width, bigRect.Height)
            End If

        End If
    End Sub

    'Lorsque vous mettez la souris en position basse
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Sets the start of a mouse stroke at the press point without drawing anything yet.
            PreviousPoint = New System.Drawing.Point(e.X, e.Y)
        End If
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        'Dessine la dernière image
        If bmp IsNot Nothing Then
            ' Clearing first keeps areas outside the bitmap white, and stretching rescales the
            ' signature after a resize.
            e.Graphics.Clear(Color.White)
            e.Graphics.DrawImage(bmp, New Rectangle(0, 0, Me.Width, Me.Height))
        End If
    End Sub


    Private Sub addPoint(newPoint As Point, Optional penWidth As Single = 0)
        ' Pad events can arrive on another thread; Invoke reruns this method on the UI thread and
        ' waits for it.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Point, Single)(AddressOf addPoint), newPoint, penWidth)
            Exit Sub
        End If
        'dessine sur l'image de fond
        '   Gestion du redimensionnement
        If beforeDraw And redimensionner Then
            effacer()
            beforeDraw = False
        End If
        'Contrôle pour le premier point
        If PreviousPoint.X = -1 And PreviousPoint.Y = -1 Then
            PreviousPoint = newPoint
        End If

        'dessine sur l'image afficher
        Dim pen As Pen = ThePen
        ' A width of 0 keeps ThePen, a 1-pixel black pen; pad widths get a temporary round-capped
        ' pen.
        If penWidth > 0 Then
            pen = New Pen(ThePen.Color, penWidth)
            pen.StartCap = Drawing2D.LineCap.Round
            pen.EndCap = Drawing2D.LineCap.Round
        End If
        '   dessin de la ligne
        Dim g As Graphics = Me.CreateGraphics()
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        g.DrawLine(pen, PreviousPoint, newPoint)
        g.Dispose()

        'Dessine sur l'image de fond
        '   creation de l'image
        Dim gBg As Graphics = Graphics.FromImage(bmp)
        gBg.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        '   dessin de la ligne
        gBg.DrawLine(pen, PreviousPoint, newPoint)
        gBg.Dispose()
        ' Only the temporary pen is disposed; ThePen is reused.
        If pen IsNot ThePen Then pen.Dispose()
        PreviousPoint = newPoint
        modifie = True
    End Sub
    'Lorsqu'on bouge la souris en position basse
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Capture stays True while a button held after a press in the control is still down.
        If Me.Capture Then
            If bmp Is Nothing Then
                Exit Sub
            End If
            Dim newPoint As New Point(e.X, e.Y)
            addPoint(newPoint, 0)
        End If
    End Sub

    'Actions à exécuter avant la fermeture
    Public Sub close()
        ' padHandler is Shared, so this closes the pad for every instance.
        If padHandler IsNot Nothing Then
            padHandler.fermerPad()
            padHandler = Nothing
        End If
    End Sub

    Public Sub effacer()
        'On efface l'image de fond
        Dim oldBmp As Bitmap = bmp
        ' The new bitmap takes the current size, and the old one is disposed only after
        ' BackgroundImage no longer points to it.
        bmp = New Bitmap(Width, Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.Clear(Color.White)
        g.Dispose()
        Me.BackgroundImage = bmp
        If oldBmp IsNot Nothing Then oldBmp.Dispose()
        PreviousPoint = New Point(-1, -1)
        If padHandler IsNot Nothing Then
            ' The pad is cleared along with the on-screen image.
            padHandler.effacer()
        End If
        modifie = True
    End Sub

    'Controler visibilite
    Private Sub UserControlSignature_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Skipping this in the designer keeps the pad from being opened at design time.
        If Not DesignMode Then
            If Visible Then
                initializePad()
                ' An existing bitmap is kept, so the signature survives hiding and showing; its
                ' size is fixed when it is first allocated.
                If bmp Is Nothing Then
                    bmp = New Bitmap(Width, Height)
                End If
                PreviousPoint = New Point(-1, -1)
            End If
        End If
    End Sub

    'Lorsque la tablette n'est plus affichée
    Private Sub UserControlSignature_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' The delegate is cleared only if it still targets this instance, leaving another
        ' instance's handler in place.
        If padHandler IsNot Nothing AndAlso padHandler.SignatureEvent IsNot Nothing AndAlso padHandler.SignatureEvent.Target Is Me Then
            padHandler.SignatureEvent = Nothing
        End If
    End Sub

End Class
