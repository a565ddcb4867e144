Option Explicit On

Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms
Imports System.Runtime.InteropServices

Module RotinasBase


    ''' <summary>
    ''' Formata um objecto RIBBON para um aspecto standard
    ''' </summary>
    ''' <param name="oObjecto">Ribbon a tratar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FormataRibbon(ByVal oObjecto As Object) As Boolean

        ' Late-bound on Object, so any object without one of these properties fails only at run
        ' time, when that property is set.
        With oObjecto
            .ShowRibbonDisplayOptionButton = False
            .CaptionAlignment = RibbonCaptionAlignment.Center
            .CausesValidation = False
            .CollapsePanel = False
            .EnableRibbonCustomization = False
            .HideMenuButtonToolTip = True
            .HideToolTip = True
            .MenuButtonEnabled = False
            .QuickPanelVisible = False
            .ShowContextMenu = False
            .ShowLauncher = False
            .ShowQuickItemsDropDownButton = False
            .ShowQuickPanelBelowRibbon = False
            .ShowQuickItemsDropDownButton = False
        End With

        Return True
    End Function

    ''' <summary>
    ''' Mostrar um erro
    ''' </summary>
    ''' <param name="iErro">Numero do erro</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MostraErro(ByVal iErro As Integer, Optional ByVal iNivel As Integer = 0) As Boolean

        Dim sMensagem As String = String.Empty

        ' Numbers not listed leave the message empty, and the box still appears with no text.
        Select Case iErro

            Case 1
                sMensagem = "o Código Postal não existe !"
            Case 2
                sMensagem = "o Comercial não existe !"
            Case 3
                sMensagem = "o NIF está incorrecto !"
            Case 4
                sMensagem = "Não é possivel apagar o agente. Existem processos deste agente!"
            Case 5
                sMensagem = "Número de contribuinte errado !"
            Case 6
                sMensagem = "Não é possivel apagar o preponente porque tem processos !"
            Case 7
                sMensagem = "A financeira não existe !"
            Case 8
                sMensagem = "Não foi possivel eliminar o registo !"

            Case 100
                sMensagem = "Deve indicar o primeiro titular !"
            Case 101
                sMensagem = "Entidade indicada não existe !"
            Case 102
                sMensagem = "Cada entidade só pode ser indicada uma vez !"
            Case 103
                sMensagem = "Deve indicar o agente !"
            Case 104
                sMensagem = "O Agente indicado não existe !"
            Case 105
                sMensagem = "Deve indicar o comercial !"
            Case 106
                sMensagem = "Deve indicar o marca !"
            Case 107
                sMensagem = "Deve indicar o modelo !"
            Case 108
                sMensagem = "Matricula incorrecta !"
            Case 109
                sMensagem = "Valor da viatura não pode ser zero !"
            Case 110
                sMensagem = "O Ano da viatura não pode ser zero !"
            Case 111
                sMensagem = "O valor do crédito tem de ser superior a zero !"
            Case 112
                sMensagem = "O número de meses deve ser superior a zero !"
            Case 113
                sMensagem = "O número de meses deve ser inferior a 121 !"
            Case 114
                sMensagem = "O número de meses indicado não é permitido !"
            Case 115
                sMensagem = "O valor de crédito não indicado não pode ser liquidado no número de meses indicado !"
            Case 116
                sMensagem = "O valor da mensalidade tem de ser superior a zero !"
            Case 117
                sMensagem = "Não existem pedidos de financiamento aprovados pelas financeiras !"
            Case 118
                sMensagem = "Existem pedidos de financiamento aprovados, mas incorrectamente preenchidos !"

            Case 200
                sMensagem = "Não foi indicado qualquer valor!"

            Case 300
                sMensagem = "Não foi possivel gravar codigo ATR !"

            Case Else
                sMensagem = ""

        End Select

        Beep()

        ' Levels other than 0 to 2 beep but show no box. The function returns True in every case.
        Select Case iNivel
            Case 0
                MsgBox(sMensagem, vbInformation, "Gestão de Créditos")
            Case 1
                MsgBox(sMensagem, vbExclamation, "Gestão de Créditos")
            Case 2
                MsgBox(sMensagem, vbCritical, "Gestão de Créditos")
        End Select


        Return True

    End Function


    ''' <summary>
    ''' Devolve objecto formatado, para utilizar em instruções SQL, no campo tem de ser no formato Date Time
    ''' </summary>
    ''' <param name="oIn">Objecto a converte</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function sqlFD(ByVal oIn As Object) As String

        Dim sValor As String

        If IsDBNull(oIn) Then
            sValor = "NULL"
        Else
            ' The fields are not zero-padded, and the value must be convertible to a date, because
            ' DBNull is the only case turned into NULL.
            sValor = "Convert(DateTime, '" & Year(oIn) & "-" & Month(oIn) & "-" & DateAndTime.Day(oIn) & " " & Hour(oIn) & ":" & Minute(oIn) & ":" & Second(oIn) & "', 102)"
        End If

        Return sValor

    End Function


    ''' <summary>
    ''' Devolver um numero em formato texto, para utilizar em instruções sql
    ''' </summary>
    ''' <param name="oIn">Numero a converter</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function sqlFN(ByVal oIn As Object) As String

        Dim sValor As String

        If IsDBNull(oIn) Then
            sValor = "NULL"
        Else
            ' The text is parsed and printed with the current culture, and then the decimal comma
            ' becomes a point. For example, "1234,5" under a comma culture gives 1234.5, which
            ' prints as "1234,5" and is returned as "1234.5". Text that is not a number throws
            ' here.
            sValor = Replace(Convert.ToDouble(oIn.ToString()), ",", ".")
        End If

        Return sValor

    End Function

    ''' <summary>
    ''' Devolve um valor boolean em formtao Texto para utilizar em comandos sql
    ''' </summary>
    ''' <param name="oIn">valor boolean a converta</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function sqlFB(ByVal oIn As Object) As String

        Dim sValor As String

        Try
            If IsDBNull(oIn) Then
                sValor = "NULL"
            Else
                ' True gives "1" and False gives "0". Text such as "True" is read as a boolean
                ' first; anything else that cannot be converted falls to "0" below.
                Dim bValor As Boolean
                If TypeOf oIn Is String AndAlso Boolean.TryParse(CStr(oIn), bValor) Then
                    sValor = Convert.ToInt32(bValor)
                Else
                    sValor = Convert.ToInt32(oIn)
                End If
            End If
        Catch ex As Exception
            sValor = "0"
        End Try

        Return sValor

    End Function


    ''' <summary>
    ''' Devolver um valor para comando sql
    ''' </summary>
    ''' <param name="oIN">Valores a converter</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SqlF(ByVal oIN As Object) As Object

        If IsDBNull(oIN) Then
            SqlF = "NULL"
        Else
            ' The value is returned as it is, with no quoting, so callers must wrap text and dates
            ' themselves.
            SqlF = oIN
        End If

    End Function

    ''' <summary>
    ''' Transforma um objecto em Boolean
    ''' </summary>
    ''' <param name="Anything">Variavel a converter</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TransformaEmBoolean(ByRef Anything As Object) As Boolean

        Dim bReturn As Boolean = False

        Try
            ' Nothing gives False. DBNull or text that cannot be read as a boolean fails and also
            ' leaves False.
            bReturn = Convert.ToBoolean(Anything)
        Catch ex As Exception
        End Try

        Return bReturn

    End Function

    ''' <summary>
    ''' Transformar um objecto em data
    ''' </summary>
    ''' <param name="dData">Data indicada em qualquer formato/texto ou data</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TransformaEmdata(ByVal dData As Object) As Date

        Try
            TransformaEmdata = Convert.ToDateTime(dData)
        Catch ex As Exception
            ' On failure the default Date value (Date.MinValue) is returned, so callers must test
            ' for it instead of expecting an exception.
            TransformaEmdata = CDate(Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Transformar um objecto em double
    ''' </summary>
    ''' <param name="anything">Valor a Transformar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TransformaEmDouble(ByRef anything As Object) As Double

        Dim fValor As Double = 0


        Try
            ' Text is parsed with the current culture. Unconvertible or overflowing input gives 0.
            fValor = Convert.ToDouble(anything)
        Catch ex As Exception
            fValor = 0
        End Try

        Return fValor

    End Function

    ''' <summary>
    ''' Transformar um objecto em Inteiro
    ''' </summary>
    ''' <param name="anything">Valor a Transformar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TransformaEmInteiro(ByRef anything As Object) As Integer

        Dim iValor As Integer = 0


        Try
            ' Fractions round to even, so 2.5 gives 2 and 3.5 gives 4. Overflow, DBNull or bad
            ' text leave 0.
            iValor = Convert.ToInt32(anything)
        Catch ex As Exception
        End Try

        Return iValor

    End Function

    ''' <summary>
    ''' Transformar um objecto em texto
    ''' </summary>
    ''' <param name="anything">Valor a Transformar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TransformaEmString(ByRef anything As Object) As String

        Dim sValor As String = String.Empty

        Try
            ' Nothing and DBNull both come back as an empty string.
            sValor = Convert.ToString(anything)
        Catch ex As Exception
        End Try

        Return sValor

    End Function


    ''' <summary>
    ''' Transformar um objecto em Long
    ''' </summary>
    ''' <param name="anything">Valor a Transformar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TransformaEmLong(ByRef anything As Object) As Int64

        Dim lValor As Long = 0


        Try
            lValor = Convert.ToInt64(anything)
        Catch ex As Exception
        End Try

        Return lValor

    End Function


    ''' <summary>
    ''' Abrir um ficheiro
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenFile_Excel() As String

        Dim oFile As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()


        With oFile
            .AddExtension = True
            ' The trailing wildcard matches .xls, .xlsx and .xlsm alike.
            .Filter = "Excel |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            ' A name of a file that does not exist can be returned. A cancelled dialog returns
            ' Nothing, so callers must check for it.
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With

        Try
            If oFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Return oFile.FileName
            End If

            Return Nothing
        Finally
            oFile.Dispose()
        End Try
    End Function


End Module
