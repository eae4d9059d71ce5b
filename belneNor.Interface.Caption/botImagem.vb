''' <summary>
''' Acts as an image button whose background is a resource image named by its string Tag plus "UP"
''' when released or "DN" when pressed. For example, Tag "Close" uses the resources "CloseUP" and
''' "CloseDN". Setting Tag shadows Control.Tag and loads the UP image at once. Load also loads it,
''' MouseDown swaps in DN, and MouseUp or MouseLeave restores UP. Each lookup runs under On Error
''' Resume Next, so errors raised there are ignored.
''' </summary>
Public Class botImagem

    Dim _Tag As String
    Public Shadows Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(ByVal value As String)
            On Error Resume Next
            _Tag = value
            BackgroundImage = My.Resources.ResourceManager.GetObject(String.Concat(Tag, "UP"))
        End Set
    End Property

    Dim _ImagemUP As System.Drawing.Image
    Public Property ImagemUP() As System.Drawing.Image
        Get
            Return _ImagemUP
        End Get
        Set(ByVal value As System.Drawing.Image)
            _ImagemUP = value
        End Set
    End Property
    Dim _ImagemDown As System.Drawing.Image
    Public Property ImagemDown() As System.Drawing.Image
        Get
            Return _ImagemDown
        End Get
        Set(ByVal value As System.Drawing.Image)
            _ImagemDown = value
        End Set
    End Property

    Private Sub Botao_Load(sender As Object, e As EventArgs) Handles Me.Load
        On Error Resume Next
        BackgroundImage = My.Resources.ResourceManager.GetObject(String.Concat(Tag, "UP"))
    End Sub
    Private Sub Botao_MouseDown(sender As Object, e As Object) Handles Me.MouseDown
        On Error Resume Next
        BackgroundImage = My.Resources.ResourceManager.GetObject(String.Concat(Tag, "DN"))
    End Sub
    Private Sub Botao_MouseUp(sender As Object, e As Object) Handles Me.MouseUp, Me.MouseLeave
        On Error Resume Next
        BackgroundImage = My.Resources.ResourceManager.GetObject(String.Concat(Tag, "UP"))
    End Sub

End Class
