' Stand-in for the ERP's COM API, written from 010_brileVex's calls: the ProgIds <Lib>.<Class> that
' BaseXGCOApi.GenericCreateApiObject asks CreateObject for, one library per ERP version. Each class
' is the shared one under that library's name; CreateObject finds it by its ProgId in the assemblies
' beside the program.
Imports System.Runtime.InteropServices

Namespace SAGE1GCOAPI10
    <ProgId("SAGE1GCOAPI10.Base100C")> Public Class Base100C : Inherits ErpApi.Base100C : End Class
    <ProgId("SAGE1GCOAPI10.ParametrosAplicacao")> Public Class ParametrosAplicacao : Inherits ErpApi.ParametrosAplicacao : End Class
    <ProgId("SAGE1GCOAPI10.DocumentoComercial")> Public Class DocumentoComercial : Inherits ErpApi.DocumentoComercial : End Class
    <ProgId("SAGE1GCOAPI10.DocumentosGcLin")> Public Class DocumentosGcLin : Inherits ErpApi.DocumentosGcLin : End Class
    <ProgId("SAGE1GCOAPI10.LotesLinha")> Public Class LotesLinha : Inherits ErpApi.LotesLinha : End Class
    <ProgId("SAGE1GCOAPI10.NumSerieLinha")> Public Class NumSerieLinha : Inherits ErpApi.NumSerieLinha : End Class
    <ProgId("SAGE1GCOAPI10.DocumentoContabilistico")> Public Class DocumentoContabilistico : Inherits ErpApi.DocumentoContabilistico : End Class
    <ProgId("SAGE1GCOAPI10.DocumentoFinanceiro")> Public Class DocumentoFinanceiro : Inherits ErpApi.DocumentoFinanceiro : End Class
    <ProgId("SAGE1GCOAPI10.DocumentosCcLin")> Public Class DocumentosCcLin : Inherits ErpApi.DocumentosCcLin : End Class
End Namespace

Namespace SAGE1GCOAPI30
    <ProgId("SAGE1GCOAPI30.Base100C")> Public Class Base100C : Inherits ErpApi.Base100C : End Class
    <ProgId("SAGE1GCOAPI30.ParametrosAplicacao")> Public Class ParametrosAplicacao : Inherits ErpApi.ParametrosAplicacao : End Class
    <ProgId("SAGE1GCOAPI30.DocumentoComercial")> Public Class DocumentoComercial : Inherits ErpApi.DocumentoComercial : End Class
    <ProgId("SAGE1GCOAPI30.DocumentosGcLin")> Public Class DocumentosGcLin : Inherits ErpApi.DocumentosGcLin : End Class
    <ProgId("SAGE1GCOAPI30.LotesLinha")> Public Class LotesLinha : Inherits ErpApi.LotesLinha : End Class
    <ProgId("SAGE1GCOAPI30.NumSerieLinha")> Public Class NumSerieLinha : Inherits ErpApi.NumSerieLinha : End Class
    <ProgId("SAGE1GCOAPI30.DocumentoContabilistico")> Public Class DocumentoContabilistico : Inherits ErpApi.DocumentoContabilistico : End Class
    <ProgId("SAGE1GCOAPI30.DocumentoFinanceiro")> Public Class DocumentoFinanceiro : Inherits ErpApi.DocumentoFinanceiro : End Class
    <ProgId("SAGE1GCOAPI30.DocumentosCcLin")> Public Class DocumentosCcLin : Inherits ErpApi.DocumentosCcLin : End Class
End Namespace

Namespace SAGE1GCOAPI40
    <ProgId("SAGE1GCOAPI40.Base100C")> Public Class Base100C : Inherits ErpApi.Base100C : End Class
    <ProgId("SAGE1GCOAPI40.ParametrosAplicacao")> Public Class ParametrosAplicacao : Inherits ErpApi.ParametrosAplicacao : End Class
    <ProgId("SAGE1GCOAPI40.DocumentoComercial")> Public Class DocumentoComercial : Inherits ErpApi.DocumentoComercial : End Class
    <ProgId("SAGE1GCOAPI40.DocumentosGcLin")> Public Class DocumentosGcLin : Inherits ErpApi.DocumentosGcLin : End Class
    <ProgId("SAGE1GCOAPI40.LotesLinha")> Public Class LotesLinha : Inherits ErpApi.LotesLinha : End Class
    <ProgId("SAGE1GCOAPI40.NumSerieLinha")> Public Class NumSerieLinha : Inherits ErpApi.NumSerieLinha : End Class
    <ProgId("SAGE1GCOAPI40.DocumentoContabilistico")> Public Class DocumentoContabilistico : Inherits ErpApi.DocumentoContabilistico : End Class
    <ProgId("SAGE1GCOAPI40.DocumentoFinanceiro")> Public Class DocumentoFinanceiro : Inherits ErpApi.DocumentoFinanceiro : End Class
    <ProgId("SAGE1GCOAPI40.DocumentosCcLin")> Public Class DocumentosCcLin : Inherits ErpApi.DocumentosCcLin : End Class
End Namespace

Namespace SAGEBGCOAPI10
    <ProgId("SAGEBGCOAPI10.BaseBusiness")> Public Class BaseBusiness : Inherits ErpApi.BaseBusiness : End Class
    <ProgId("SAGEBGCOAPI10.ParametrosAplicacao")> Public Class ParametrosAplicacao : Inherits ErpApi.ParametrosAplicacao : End Class
    <ProgId("SAGEBGCOAPI10.DocumentoComercial")> Public Class DocumentoComercial : Inherits ErpApi.DocumentoComercial : End Class
    <ProgId("SAGEBGCOAPI10.DocumentosGcLin")> Public Class DocumentosGcLin : Inherits ErpApi.DocumentosGcLin : End Class
    <ProgId("SAGEBGCOAPI10.LotesLinha")> Public Class LotesLinha : Inherits ErpApi.LotesLinha : End Class
    <ProgId("SAGEBGCOAPI10.NumSerieLinha")> Public Class NumSerieLinha : Inherits ErpApi.NumSerieLinha : End Class
    <ProgId("SAGEBGCOAPI10.DocumentoContabilistico")> Public Class DocumentoContabilistico : Inherits ErpApi.DocumentoContabilistico : End Class
    <ProgId("SAGEBGCOAPI10.DocumentoFinanceiro")> Public Class DocumentoFinanceiro : Inherits ErpApi.DocumentoFinanceiro : End Class
    <ProgId("SAGEBGCOAPI10.DocumentosCcLin")> Public Class DocumentosCcLin : Inherits ErpApi.DocumentosCcLin : End Class
End Namespace

Namespace SAGENGCOAPI
    <ProgId("SAGENGCOAPI.BaseNext")> Public Class BaseNext : Inherits ErpApi.BaseNext : End Class
    <ProgId("SAGENGCOAPI.ParametrosAplicacao")> Public Class ParametrosAplicacao : Inherits ErpApi.ParametrosAplicacao : End Class
    <ProgId("SAGENGCOAPI.DocumentoComercial")> Public Class DocumentoComercial : Inherits ErpApi.DocumentoComercial : End Class
    <ProgId("SAGENGCOAPI.DocumentosGcLin")> Public Class DocumentosGcLin : Inherits ErpApi.DocumentosGcLin : End Class
    <ProgId("SAGENGCOAPI.LotesLinha")> Public Class LotesLinha : Inherits ErpApi.LotesLinha : End Class
    <ProgId("SAGENGCOAPI.NumSerieLinha")> Public Class NumSerieLinha : Inherits ErpApi.NumSerieLinha : End Class
    <ProgId("SAGENGCOAPI.DocumentoContabilistico")> Public Class DocumentoContabilistico : Inherits ErpApi.DocumentoContabilistico : End Class
    <ProgId("SAGENGCOAPI.DocumentoFinanceiro")> Public Class DocumentoFinanceiro : Inherits ErpApi.DocumentoFinanceiro : End Class
    <ProgId("SAGENGCOAPI.DocumentosCcLin")> Public Class DocumentosCcLin : Inherits ErpApi.DocumentosCcLin : End Class
End Namespace
