' Copies each line of an API document into a VelvovoDocComercial, building one VelvovoDocComLine
' per source line and copying it field by field. The API document arrives as Object, so every
' member access on it is resolved at run time. A missing member or an unconvertible value
' therefore raises an exception, which the catch block turns into the returned Result.
Imports evbeVia
Imports System.Data.SqlClient

Partial Public Class DocumentoComercial

    ''' <summary>
    ''' Replaces every line of velvovoDoc with the API document's lines. Failures come back as an
    ''' Err result and are never thrown.
    ''' </summary>
    Private Function LinhasFromApiToVelvovo(ByRef oDocApi As Object, ByRef velvovoDoc As VelvovoDocComercial) As Result

        ' oRes starts as Ok with an empty message and changes only when an exception is caught, so
        ' an API document with no lines still returns Ok.
        Dim oRes As New Result(Result.EnumResultType.Ok, String.Empty), i As Integer, l As VelvovoDocComLine = Nothing

        Try

            ' Clearing first means a failure part way through leaves velvovoDoc holding just the
            ' lines copied before it, not its earlier lines.
            velvovoDoc.Lines.Clear()

            ' The API collection is indexed from 1 up to Count; when Count is zero the loop body
            ' never runs.
            For i = 1 To oDocApi.Linhas.Count

                l = New VelvovoDocComLine

                With l
                    .Armazem = oDocApi.Linhas(i).Armazem
                    .Artigo = oDocApi.Linhas(i).Artigo
                    .Desconto = oDocApi.Linhas(i).Desconto
                    .DescontoValor = oDocApi.Linhas(i).ValorDescontoLinha
                    .Descricao = oDocApi.Linhas(i).Descricao
                    .LinhaRelacionada = oDocApi.Linhas(i).LinhaRelacionada
                    .MotivoIsencao = oDocApi.Linhas(i).MotivoIsencao
                    .NumeroDaLinha = oDocApi.Linhas(i).NumeroDaLinha
                    .OrAno = oDocApi.Linhas(i).Orano
                    .OrDoc = oDocApi.Linhas(i).Ordoc
                    .OrLinha = oDocApi.Linhas(i).LinhaOriginal
                    .OrNum = oDocApi.Linhas(i).Ornum
                    .OrSerie = oDocApi.Linhas(i).Orserie
                    .Quantidade = oDocApi.Linhas(i).Quantidade
                    .PrecoUnitario = oDocApi.Linhas(i).PrecoUnitario
                    .TaxaDesconto = oDocApi.Linhas(i).TaxaDesconto
                    .TaxaIva = oDocApi.Linhas(i).TaxaIva
                    .TaxaRetencao = oDocApi.Linhas(i).TaxaRetencao
                    .TipoDeLinha = oDocApi.Linhas(i).TipoDeLinha
                    .Unidade = oDocApi.Linhas(i).Unidade
                    .ValorDescontoLinha = oDocApi.Linhas(i).ValorDescontoLinha
                    .ValorRetencao = oDocApi.Linhas(i).ValorRetencao
                    .Vendedor = oDocApi.Linhas(i).Vendedor
                End With

                velvovoDoc.Lines.Add(l)

            Next

        Catch ex As Exception

            oRes.Tipo = Result.EnumResultType.Err
            oRes.Mensagem = "DocumentoComercial::LinhasFromApiToVelvovo Erro: " & ex.Message
            ' When there is an inner exception, its message is appended on a new line after the
            ' outer message.
            If Not IsNothing(ex.InnerException) Then oRes.Mensagem = oRes.Mensagem & vbCrLf & ex.InnerException.Message

        End Try

        Return oRes

    End Function

End Class
