''' <summary>
''' Describes the outcome of an operation as a kind, a message and a numeric error code. Only the
''' three-argument constructor sets a code other than 0, and the parameterless one gives success
''' with an empty message. Because the aliases share values, a check such as Tipo =
''' EnumResultType.Erro matches any error.
''' </summary>
Public Class Result

    Enum EnumResultType
        success
        [error]
        warning
        ' Other names the callers use for the same outcomes; value 0 stays success.
        Sucesso = success
        Sucess = success
        OK = success
        ResultOK = success
        gxOK = success
        Information = success
        Erro = [error]
        Err = [error]
        Falha = [error]
        Failed = [error]
        Excepcao = [error]
        Exception = [error]
        gxError = [error]
    End Enum

    Public Property Tipo As EnumResultType
    Public Property Mensagem As String
    Public Property Erro As Integer

    Public Sub New(Type As EnumResultType, Optional Message As String = "")

        Me.Tipo = Type
        Me.Mensagem = Message
        Me.Erro = 0

    End Sub

    Public Sub New(Type As EnumResultType, Message As String, Erro As Integer)

        Me.Tipo = Type
        Me.Mensagem = Message
        Me.Erro = Erro

    End Sub


    Public Sub New()

        Me.Tipo = EnumResultType.success
        Me.Mensagem = String.Empty
        Me.Erro = 0

    End Sub

End Class
