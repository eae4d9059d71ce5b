' Represents one container pre-scheduling record as a data contract serialized through
' IO.Json.Serializer. It can be built empty, from JSON text, or from an object that answers
' item(key) with column-named values. The JSON path deserializes into a temporary instance and
' copies it field by field, while the object path reads each key independently under On Error
' Resume Next. Most string getters turn Nothing into an empty string, but Status and Location
' return the stored value as is. Completo is computed from FaixaID rather than stored, and the two
' load paths do not fill the same set of fields.
Imports System.Runtime.Serialization
Imports belneNor.Infra.IO

<DataContract()> Public Class agPreAgendamento


    Private _CNPJTransportadora As String
    Private _CNPJDeposito As String
    Private _CNPJArmador As String
    Private _cdArmador As String
    Private _BL As String
    Private _Importador As String
    Private _Container As String
    Private _ISOContainer As String
    Private _FaixaID As Long
    Private _ID As Long
    Private _Motorista_Nome As String
    Private _Motorista_CPF As String
    Private _Navio As String
    Private _Viagem As String
    Private _cdPorto As String
    Private _nmPorto As String
    Private _dtAgendamento As String
    ''' <summary>
    ''' Starts True, and only the JSON constructor or the setter changes it; a record loaded from a
    ''' column object keeps True.
    ''' </summary>
    Private _Previa As Boolean = True

    Private _Placa As String
    Private _REAG As Long
    Private _IDAGE As Long
    Private _Status As String
    Private _Location As String



    Public Sub New()

    End Sub
    ''' <summary>
    ''' Copies each field from the deserialized instance, some through properties and some through
    ''' its private fields; a field added later must be added here too, or the JSON path leaves it
    ''' at its default.
    ''' </summary>
    Public Sub New(Json As String)
        Dim Agendamento As agPreAgendamento = IO.Json.DeserializeClass(Json, GetType(agPreAgendamento))
        _BL = Agendamento.BL
        _CNPJArmador = Agendamento.CNPJArmador
        _CNPJDeposito = Agendamento.CNPJDeposito
        _CNPJTransportadora = Agendamento.CNPJTransportadora
        _Container = Agendamento.Container
        _FaixaID = Agendamento.FaixaID
        _ID = Agendamento.ID
        ' IIf evaluates both arms before choosing one: a missing, empty or all-space importer
        ' becomes "TO ORDER", so "  " trims to "" and is replaced, while " X " is kept untrimmed
        ' as " X ".
        _Importador = IIf(Trim(Agendamento.Importador & "") = String.Empty, "TO ORDER", Agendamento.Importador)
        _Motorista_CPF = Agendamento._Motorista_CPF
        _Motorista_Nome = Agendamento._Motorista_Nome
        _Navio = Agendamento._Navio
        _cdPorto = Agendamento.cdPorto
        _REAG = Agendamento.REAG
        _ISOContainer = Agendamento._ISOContainer
        _Viagem = Agendamento._Viagem
        _dtAgendamento = Agendamento.DtAgendamento
        _Previa = Agendamento.Previa
        _nmPorto = Agendamento.NmPorto
        _cdArmador = Agendamento.cdArmador
        _Placa = Agendamento.Placa
        _IDAGE = Agendamento.IDAGE
        _Status = Agendamento.Status
        _Location = Agendamento.Location
    End Sub

    ''' <summary>
    ''' Each line stands on its own under On Error Resume Next, so a missing key or a failed
    ''' conversion skips only that field; cdPorto and REAG are never read here and stay Nothing and
    ''' 0.
    ''' </summary>
    Public Sub New(Dados As Object)
        On Error Resume Next

        _CNPJTransportadora = Dados.item("AG_TRANSP_CNPJ") & ""
        _CNPJDeposito = Dados.item("AG_DEPOT_CNPJ") & ""
        _CNPJArmador = Dados.item("AG_ARMADOR_CNPJ") & ""
        _cdArmador = Dados.item("ARM_CODE") & ""
        _BL = Dados.item("AG_BL") & ""
        _Importador = Dados.item("AG_IMPORTADOR_NOME") & ""
        _Container = Dados.item("AG_CONTAINER") & ""
        _ISOContainer = Dados.item("AG_ISO") & ""
        ' Val parses leading digits and returns 0 for text without them: "12" gives 12, "12a"
        ' gives 12 and "" gives 0, which leaves Completo False.
        _FaixaID = Val(Dados.item("HR_ID") & "")
        ' ID is filled from AGIMP_ID while IDAGE is filled from AG_ID, so the two identifiers come
        ' from different columns; in agPreAgendamentoTMS, ID comes from AG_ID instead.
        _ID = Val(Dados.item("AGIMP_ID") & "")
        _Motorista_Nome = Dados.item("AG_MOTORISTA_NOME") & ""
        _Motorista_CPF = Dados.item("AG_MOTORISTA_CPF") & ""
        _Navio = Dados.item("AG_NAVIO_NOME") & ""
        _Viagem = Dados.item("AG_VIAGEM") & ""
        _nmPorto = Dados.item("AG_PORTO_NOME") & ""
        _dtAgendamento = Dados.item("AG_DT_FAIXA") & ""
        _Placa = Dados.item("AG_PLACA") & ""
        _IDAGE = Val(Dados.item("AG_ID") & "")
        _Status = Dados.item("AG_STATUS") & ""
        _Location = Dados.item("Depot_Local") & ""


    End Sub

    ''' <summary>
    ''' Shadows, with an Object return type, so the JSON is only produced when the call is made
    ''' through an agPreAgendamento reference; through Object, the base ToString runs.
    ''' </summary>
    Public Shadows Function ToString() As Object
        Return IO.Json.Serializer(Me)

    End Function


    <System.Runtime.Serialization.DataMember()>
    Public Property CNPJArmador As String
        Set(value As String)
            _CNPJArmador = value
        End Set
        Get
            ' Like most string getters here, returns "" when the field is Nothing, so callers see
            ' empty strings rather than nulls.
            Return If(_CNPJArmador, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property BL As String
        Set(value As String)
            _BL = value
        End Set
        Get
            Return If(_BL, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Importador As String
        Set(value As String)
            _Importador = value
        End Set
        Get
            Return If(_Importador, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Container As String
        Set(value As String)
            _Container = value
        End Set
        Get
            Return If(_Container, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property ISOContainer As String
        Set(value As String)
            _ISOContainer = value
        End Set
        Get
            Return If(_ISOContainer, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property FaixaID As Long
        Set(value As Long)
            _FaixaID = value
        End Set
        Get
            Return _FaixaID
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property ID As Long
        Set(value As Long)
            _ID = value
        End Set
        Get
            Return _ID
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Motorista_Nome As String
        Set(value As String)
            _Motorista_Nome = value
        End Set
        Get
            Return If(_Motorista_Nome, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Motorista_CPF As String
        Set(value As String)
            _Motorista_CPF = value
        End Set
        Get
            Return If(_Motorista_CPF, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Placa As String
        Set(value As String)
            _Placa = value
        End Set
        Get
            Return If(_Placa, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Navio As String
        Set(value As String)
            _Navio = value
        End Set
        Get
            Return If(_Navio, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Viagem As String
        Set(value As String)
            _Viagem = value
        End Set
        Get
            Return If(_Viagem, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property cdPorto As String
        Set(value As String)
            _cdPorto = value
        End Set
        Get
            Return If(_cdPorto, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property REAG As Long
        Set(value As Long)
            _REAG = value
        End Set
        Get
            Return _REAG
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property CNPJTransportadora As String
        Set(value As String)
            _CNPJTransportadora = value
        End Set
        Get
            Return If(_CNPJTransportadora, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property CNPJDeposito As String
        Set(value As String)
            _CNPJDeposito = value
        End Set
        Get
            Return If(_CNPJDeposito, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property DtAgendamento As String
        Set(value As String)
            _dtAgendamento = value
        End Set
        Get
            Return If(_dtAgendamento, "")
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Previa As Boolean
        Set(value As Boolean)
            _Previa = value
        End Set
        Get
            Return _Previa
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public ReadOnly Property Completo As Boolean
        Get
            ' Recomputed on each read from FaixaID: 0, as left by a missing HR_ID, gives False,
            ' while 5 gives True.
            Return _FaixaID > 0
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property cdArmador As String
        Set(value As String)
            _cdArmador = value
        End Set
        Get
            Return If(_cdArmador, "")
        End Get
    End Property


    <System.Runtime.Serialization.DataMember()>
    Public Property NmPorto As String
        Set(value As String)
            _nmPorto = value
        End Set
        Get
            Return If(_nmPorto, "")
        End Get
    End Property


    <System.Runtime.Serialization.DataMember()>
    Public Property Status As String
        Set(value As String)
            _Status = value
        End Set
        Get
            ' Returns the raw field, so unlike most string getters here this can be Nothing; the
            ' same holds for Location.
            Return _Status
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property IDAGE As Long
        Set(value As Long)
            _IDAGE = value
        End Set
        Get
            Return _IDAGE
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property Location As String
        Set(value As String)
            _Location = value
        End Set
        Get
            Return _Location
        End Get
    End Property

End Class
