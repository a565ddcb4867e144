Imports brileVex
''' <summary>
''' Shared across the application. mySession and mApiXGCO stay Nothing until assigned.
''' </summary>
Module Variaveis

  Public mySession As cl_sessao
  Public Const sNomeAplicacao As String = "ObdeDex"
  Public Const iNumeroAplicacao As Integer = 40

  ' Variável que disponibiliza acesso às API´s da isi
  Public mApiXGCO As BaseXGCOApi

  ' Variaveis para a configuração da box de aviso
  Public myboxAlertBackColor As Color = Color.FromArgb(0, 115, 198)
  Public myboxAlertForekColor As Color = Color.White

End Module
