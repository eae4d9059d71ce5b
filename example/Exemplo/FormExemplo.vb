Imports belneNor.Infra.Common
Imports belneNor.Proxy.eTracking

''' <summary>
''' Example program: a borderless form topped by BarraCaption; the button checks the depot whose
''' CNPJ is typed against the scheduling service.
''' </summary>
Public Class FormExemplo
    Inherits Form

    Private ReadOnly Barra As New belneNor.[Interface].Caption.BarraCaption With {.Caption = "Depósitos", .ShowOnTop = True, .HabilitaMaximizar = True}
    Private ReadOnly txtCNPJ As New TextBox With {.Location = New Point(12, 48), .Width = 200}
    Private WithEvents btnVerifica As New Button With {.Location = New Point(220, 46), .Text = "Verificar"}
    Private ReadOnly lblResultado As New Label With {.Location = New Point(12, 84), .AutoSize = True}

    Public Sub New()
        ' With no border, the form has no system title bar or sizing frame. Barra is added to take
        ' that place at the top.
        FormBorderStyle = FormBorderStyle.None
        ' The form receives key events before the focused control, such as the text box, sees
        ' them.
        KeyPreview = True
        Size = New Size(400, 130)
        Controls.AddRange({txtCNPJ, btnVerifica, lblResultado, Barra})
    End Sub

    Private Sub btnVerifica_Click(sender As Object, e As EventArgs) Handles btnVerifica.Click
        ' The token is rebuilt on every click from Settings.ini and the current date. It matches
        ' the check on the service side only when that side reads the same key on the same day.
        ' TRANSP is sent empty.
        Dim Deposito As agDeposito = New Depot().VerificaDeposito(txtCNPJ.Text, "", New belneNor.Infra.Validacao.Token().TK)
        ' On success, shows the status and the window hour separated by two spaces; otherwise,
        ' shows the service's message.
        lblResultado.Text = If(Deposito.FlagSucesso, Deposito.Status & "  " & Deposito.hrJanela, Deposito.Mensagem)
    End Sub

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on its UI thread for dialogs, the clipboard
    ''' and drag and drop.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main()
        Application.Run(New FormExemplo())
    End Sub
End Class
