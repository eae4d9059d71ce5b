Imports belneNor.Interface.Caption
Imports belneNor.Interface.Check

''' <summary>
''' Each test hosts the control on a shown Form, as a program would, and raises the control's own
''' mouse and key events.
''' </summary>
Public Class CaptionTests
    ''' <summary>
    ''' Gets the non-public instance method by name from Control (OnClick, OnKeyUp, OnMouseMove,
    ''' ...) and invokes it on the given control. The call dispatches to the control's own override,
    ''' so the control reacts as it would to real input. The named method must be declared on
    ''' Control itself.
    ''' </summary>
    Private Shared Sub Dispara(pControle As Control, pMetodo As String, pArgs As EventArgs)
        GetType(Control).GetMethod(pMetodo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pControle, {pArgs})
    End Sub

    ''' <summary>
    ''' Left button, one click, fixed Y of 5. Only X varies, and drag distances are measured from
    ''' it.
    ''' </summary>
    Private Shared Function Mouse(X As Integer) As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, X, 5, 0)
    End Function

    ''' <summary>
    ''' With no window manager under Xvfb, a shown window's state never changes, so the tests of
    ''' WindowState use a form that is not shown yet.
    ''' </summary>
    Private Function Janela(Optional pConfigura As Action(Of BarraCaption) = Nothing, Optional pMostra As Boolean = True) As BarraCaption
        ' Manual start position keeps the Location set by a test. The 400-pixel width is what the
        ' drag test halves when it checks how far the form may be clamped.
        Dim pForm As New Form With {.FormBorderStyle = FormBorderStyle.None, .KeyPreview = True, .Width = 400, .Height = 300, .StartPosition = FormStartPosition.Manual}
        Dim pBarra As New BarraCaption()
        ' The bar is configured before it is added to the form and before the form is shown.
        If pConfigura IsNot Nothing Then pConfigura(pBarra)
        pForm.Controls.Add(pBarra)
        If pMostra Then pForm.Show()
        ' Lets pending window messages run before the caller inspects the controls.
        Application.DoEvents()
        Return pBarra
    End Function

    Private Function Filho(pBarra As BarraCaption, pNome As String) As Control
        ' Finds a child by its Name key and returns Nothing when no child has that name, so the
        ' tests depend on the bar's internal control names.
        Return pBarra.Controls(pNome)
    End Function

    <Fact>
    Public Sub Caption_Fechar_Minimizar_Escape()
        Dim pBarra As BarraCaption = Janela(Sub(b) b.Caption = "Depósito")
        Assert.Equal("Depósito", Filho(pBarra, "lblCaption").Text)
        Assert.Equal(DockStyle.Top, pBarra.Dock)
        Dim pForm As Form = pBarra.ParentForm
        ' Clicking the close button disposes the hosting form.
        Dispara(Filho(pBarra, "btnClose"), "OnClick", EventArgs.Empty)
        Assert.True(pForm.IsDisposed)
        Dim pOutra As Form = Janela().ParentForm
        ' Keys are raised on the form itself. A key other than Escape leaves it open, and Escape
        ' closes it.
        Dispara(pOutra, "OnKeyUp", New KeyEventArgs(Keys.A))
        Assert.False(pOutra.IsDisposed)
        Dispara(pOutra, "OnKeyUp", New KeyEventArgs(Keys.Escape))
        Assert.True(pOutra.IsDisposed)
        Dim pOculta As BarraCaption = Janela(Nothing, False)
        Dispara(Filho(pOculta, "btnMinimizar"), "OnClick", EventArgs.Empty)
        Assert.Equal(FormWindowState.Minimized, pOculta.ParentForm.WindowState)
    End Sub

    <Fact>
    Public Sub OnTop_MostraEMarcaTopMost()
        Dim pBarra As BarraCaption = Janela(Sub(b) b.ShowOnTop = True)
        Dim pCheck As Control = Filho(pBarra, "chkOnTop")
        Assert.True(pCheck.Visible)
        Assert.True(Filho(pBarra, "lblOnTop").Visible)
        ' Each click on the check flips the form's TopMost: the first sets it, the second clears
        ' it.
        Dispara(pCheck, "OnClick", EventArgs.Empty)
        Assert.True(pBarra.ParentForm.TopMost)
        Dispara(pCheck, "OnClick", EventArgs.Empty)
        Assert.False(pBarra.ParentForm.TopMost)
        pBarra.ParentForm.Close()
    End Sub

    <Fact>
    Public Sub DuploClique_SoComHabilitaMaximizar_EBotaoMin()
        ' Double-clicking toggles between Maximized and Normal only when HabilitaMaximizar is set.
        ' Without it, the form stays Normal.
        Dim pBarra As BarraCaption = Janela(Sub(b) b.HabilitaMaximizar = True, False)
        Dispara(pBarra, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(FormWindowState.Maximized, pBarra.ParentForm.WindowState)
        Dispara(pBarra, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(FormWindowState.Normal, pBarra.ParentForm.WindowState)
        Dim pSem As BarraCaption = Janela(Nothing, False)
        Dispara(pSem, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(FormWindowState.Normal, pSem.ParentForm.WindowState)
        Dim pSemMin As BarraCaption = Janela(Sub(b) b.BotaoMin = False)
        ' BotaoMin = False hides only the minimise button; the close button stays visible.
        Assert.False(Filho(pSemMin, "btnMinimizar").Visible)
        Assert.True(Filho(pSemMin, "btnClose").Visible)
        pSemMin.ParentForm.Close()
    End Sub

    <Fact>
    Public Sub Arrastar_MoveEDeixaMetadeNaTela()
        Dim pBarra As BarraCaption = Janela()
        Dim pForm As Form = pBarra.ParentForm
        pForm.Location = New Point(10, 10)
        ' Worked example: with the form at X 10, pressing at X 5 and moving to X 35 moves the form
        ' by 30, to X 40.
        Dispara(Filho(pBarra, "lblCaption"), "OnMouseDown", Mouse(5))
        Dispara(Filho(pBarra, "lblCaption"), "OnMouseMove", Mouse(35))
        Assert.Equal(40, pForm.Left)
        ' Pressing on the bar itself, not only on its label, also starts a drag.
        Dispara(pBarra, "OnMouseDown", Mouse(5))
        ' A move of 4995 pixels is clamped. Since \ binds tighter than -, the expected Left is the
        ' screen width minus 200 (half of 400), which leaves half the form on screen.
        Dispara(pBarra, "OnMouseMove", Mouse(5000))
        Assert.Equal(My.Computer.Screen.Bounds.Width - pForm.Width \ 2, pForm.Left)
        pForm.Close()
    End Sub

    <Fact>
    Public Sub BotImagem_ImagensDaTag()
        Dim pBotao As New botImagem()
        ' Setting Tag chooses the images: "Close" gives a background image, and an unknown tag
        ' such as "Nada" gives none.
        pBotao.Tag = "Close"
        Dim pUP As Image = pBotao.BackgroundImage
        Assert.NotNull(pUP)
        Dispara(pBotao, "OnMouseDown", Mouse(1))
        Assert.NotNull(pBotao.BackgroundImage)
        ' Pressing swaps in a different image object; releasing leaves a non-null image again.
        Assert.NotSame(pUP, pBotao.BackgroundImage)
        Dispara(pBotao, "OnMouseUp", Mouse(1))
        Assert.NotNull(pBotao.BackgroundImage)
        pBotao.Tag = "Nada"
        Assert.Null(pBotao.BackgroundImage)
    End Sub

    <Fact>
    Public Sub CheckBox_AlternaEModoRadio()
        ' Three distinct bitmaps, so that Assert.Same can tell which one the control is showing.
        Dim pON As New Bitmap(1, 1), pOFF As New Bitmap(1, 1), pPress As New Bitmap(1, 1)
        Dim pCheck As New ucCheckBox With {.ImagemON = pON, .ImagemOFF = pOFF, .ImagemPress = pPress}
        Dim pEventos As Integer = 0
        AddHandler pCheck.CheckChanged, Sub() pEventos += 1
        Assert.Same(pOFF, pCheck.BackgroundImage)
        Dispara(pCheck, "OnMouseDown", Mouse(1))
        Assert.Same(pPress, pCheck.BackgroundImage)
        Dispara(pCheck, "OnMouseUp", Mouse(1))
        ' Only the click toggles Checked; pressing shows ImagemPress, and checking shows ImagemON.
        Dispara(pCheck, "OnClick", EventArgs.Empty)
        Assert.True(pCheck.Checked)
        Assert.Same(pON, pCheck.BackgroundImage)
        Dispara(pCheck, "OnClick", EventArgs.Empty)
        Assert.False(pCheck.Checked)
        Assert.Equal(2, pEventos)
        ' Assigning the value Checked already holds raises no CheckChanged event.
        pCheck.Checked = False
        Assert.Equal(2, pEventos)
        pCheck.RadioButton = True
        ' In radio mode, a click checks the control but a second click does not uncheck it, so
        ' only one more event is counted.
        Dispara(pCheck, "OnClick", EventArgs.Empty)
        Dispara(pCheck, "OnClick", EventArgs.Empty)
        Assert.True(pCheck.Checked)
        Assert.Equal(3, pEventos)
    End Sub
End Class
