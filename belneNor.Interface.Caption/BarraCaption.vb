' Acts as a title bar docked at the top of its parent form: it drags that form, closes or
' minimizes it through two image buttons, closes it on Escape, and can toggle TopMost and the
' maximized state. MouseDown on the bar, icon or label stores the grab point, and MouseMove turns
' later pointer movement into moves of the parent form. Escape handling only works after Load,
' which rebinds lForm from a placeholder form to the parent.
Imports belneNor.[Interface].Check

Public Class BarraCaption

    Dim _Caption As String = "Caption"

    ''' <summary>
    ''' Pointer position inside the control when the button went down; MouseMove measures movement
    ''' against it.
    ''' </summary>
    Dim lPos_X As Integer
    Dim lPos_Y As Integer
    Private WithEvents lForm As New Form

    Private Sub BarraCaption_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, picIcone.MouseDown, lblCaption.MouseDown
        lPos_X = e.X
        lPos_Y = e.Y
    End Sub
    Private Sub BarraCaption_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, picIcone.MouseMove, lblCaption.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Moving the pointer from X=10 to X=25 gives Left -= (10 - 25), shifting the form 15
            ' pixels right so the grab point stays under the pointer.
            ParentForm.Left -= (lPos_X - e.X)
            ParentForm.Top -= (lPos_Y - e.Y)
            ' Only the right and bottom edges are limited: with a 1920-pixel screen and a
            ' 400-pixel form, Left stops at 1720, keeping half the form on screen.
            If ParentForm.Left > My.Computer.Screen.Bounds.Width - ParentForm.Width / 2 Then
                ' Rebases the grab point after clamping.
                lPos_X = e.X
                ParentForm.Left = My.Computer.Screen.Bounds.Width - ParentForm.Width / 2

            End If
            If ParentForm.Top > My.Computer.Screen.Bounds.Height - ParentForm.Height / 2 Then
                lPos_Y = e.Y
                ParentForm.Top = My.Computer.Screen.Bounds.Height - ParentForm.Height / 2

            End If
        End If
    End Sub

    Dim _ShowOnTop As Boolean = False
    Public Property ShowOnTop() As Boolean
        Get
            Return _ShowOnTop
        End Get
        Set(ByVal value As Boolean)
            _ShowOnTop = value
            ' Only shows or hides the on-top checkbox and label; TopMost changes when the checkbox
            ' does.
            chkOnTop.Visible = value
            lblOnTop.Visible = value
            Me.Refresh()
        End Set
    End Property
    Dim _HabilitaMaximizar As Boolean = False
    Public Property HabilitaMaximizar() As Boolean
        Get
            Return _HabilitaMaximizar
        End Get
        Set(ByVal value As Boolean)
            _HabilitaMaximizar = value
            Me.Refresh()
        End Set
    End Property
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            lblCaption.Text = value
            _Caption = value
            Me.Refresh()
        End Set
    End Property
    Dim _BotaoMin As Boolean = True
    Public Property BotaoMin() As Boolean
        Get
            Return _BotaoMin
        End Get
        Set(ByVal value As Boolean)
            _BotaoMin = value
            btnMinimizar.Visible = value
        End Set
    End Property
    Private Sub BarraCaption_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting Tag also loads each button's image from resources, and btn_Click picks the
        ' action by these strings.
        btnClose.Tag = "Close"
        btnMinimizar.Tag = "Min"
        Dock = DockStyle.Top
        ' Replaces the placeholder form so lForm_KeyUp listens to the parent form's KeyUp.
        lForm = Me.ParentForm
    End Sub


    Private Sub btn_Click(sender As Object, e As EventArgs) Handles btnClose.Click, btnMinimizar.Click
        Select Case sender.tag
            Case "Close"
                ParentForm.Close()
            Case "Min"
                ParentForm.WindowState = FormWindowState.Minimized
        End Select

    End Sub

    Private Sub lForm_KeyUp(sender As Object, e As KeyEventArgs) Handles lForm.KeyUp
        If e.KeyData = Keys.Escape Then ParentForm.Close()
    End Sub

    ''' <summary>
    ''' Handling CheckChanged as well as Validated makes TopMost follow the checkbox as soon as it
    ''' changes.
    ''' </summary>
    Private Sub chkOnTop_Validated(sender As Object, e As EventArgs) Handles chkOnTop.Validated, chkOnTop.CheckChanged
        ParentForm.TopMost = chkOnTop.Checked

    End Sub
    Private Sub BarraCaption_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        ' Only double-clicks on the bar itself reach here, not on the icon or label.
        If _HabilitaMaximizar Then
            If ParentForm.WindowState = FormWindowState.Maximized Then
                ParentForm.WindowState = FormWindowState.Normal
            Else
                ParentForm.WindowState = FormWindowState.Maximized
            End If
        End If

    End Sub
End Class
