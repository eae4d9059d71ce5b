Namespace Global.belneNor.[Interface].Check
    ''' <summary>
    ''' Image check box: shows ImagemON when checked, ImagemOFF when not and ImagemPress while the
    ''' mouse is down. A click toggles Checked; with RadioButton a click only checks.
    ''' </summary>
    Public Class ucCheckBox
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Raised only from the Checked setter, and only when the value really changes. Setting the
        ''' same value again redraws the image but raises nothing.
        ''' </summary>
        Public Event CheckChanged As EventHandler

        Dim _Checked As Boolean = False
        Public Property Checked() As Boolean
            Get
                Return _Checked
            End Get
            Set(ByVal value As Boolean)
                ' Compared before the assignment, because afterwards the old value is gone. The
                ' image is refreshed before the event is raised, so handlers already see the new
                ' picture.
                Dim pMudou As Boolean = (_Checked <> value)
                _Checked = value
                MostraImagem()
                If pMudou Then RaiseEvent CheckChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Dim _ImagemON As Image
        Public Property ImagemON() As Image
            Get
                Return _ImagemON
            End Get
            Set(ByVal value As Image)
                ' Both ON and OFF setters redraw at once, so it does not matter whether the images
                ' or Checked are set first.
                _ImagemON = value
                MostraImagem()
            End Set
        End Property
        Dim _ImagemOFF As Image
        Public Property ImagemOFF() As Image
            Get
                Return _ImagemOFF
            End Get
            Set(ByVal value As Image)
                _ImagemOFF = value
                MostraImagem()
            End Set
        End Property
        Dim _ImagemPress As Image
        Public Property ImagemPress() As Image
            Get
                Return _ImagemPress
            End Get
            Set(ByVal value As Image)
                ' Not redrawn on set, because this image is shown only from the next MouseDown.
                _ImagemPress = value
            End Set
        End Property
        Dim _RadioButton As Boolean = False
        Public Property RadioButton() As Boolean
            Get
                Return _RadioButton
            End Get
            Set(ByVal value As Boolean)
                ' Read only when the control is clicked, so switching it on does not change
                ' Checked.
                _RadioButton = value
            End Set
        End Property

        Private Sub MostraImagem()
            ' When the image chosen for the current state is Nothing, the background is cleared.
            BackgroundImage = If(_Checked, _ImagemON, _ImagemOFF)
        End Sub
        Private Sub ucCheckBox_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
            ' While the button is down, this replaces the shown image, ignoring Checked. A Nothing
            ' ImagemPress leaves the background empty until MouseUp restores the state image.
            BackgroundImage = _ImagemPress
        End Sub
        Private Sub ucCheckBox_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
            MostraImagem()
        End Sub
        Private Sub ucCheckBox_Click(sender As Object, e As EventArgs) Handles Me.Click
            ' Goes through the property so that it redraws and raises the event. With RadioButton
            ' True, a click on a checked box assigns True again, so no CheckChanged is raised.
            ' With RadioButton False, a click flips True to False and raises the event.
            Checked = _RadioButton OrElse Not _Checked
        End Sub
    End Class
End Namespace
