' Stand-in for the remote scheduling service: hosts Servico on the address in App.config.
Module Program
    Sub Main()
        Dim Host = Servico.Abre(Configuration.ConfigurationManager.AppSettings("Endereco"))
        Console.WriteLine("Servico de agendamento em " & Host.BaseAddresses(0).ToString)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
