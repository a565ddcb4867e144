' Stand-in for the Syncfusion Windows Forms components: the enumerations and option holders the
' suite's forms set (visual styles, scroll bars, borders, selection, version), written from the
' suite's callers. Most are look-only here and are kept as plain properties.

Namespace Syncfusion.Windows.Forms

    ''' <summary>
    ''' Syncfusion's GridVisualStyles has more members than these five, such as Office2007Black.
    ''' This stub defines only these, so a style it lacks will not compile against it.
    ''' </summary>
    Public Enum GridVisualStyles
        SystemTheme = 0
        Office2007Blue = 1
        Metro = 10
        Office2016Colorful = 12
        Office2016White = 13
    End Enum

    Public Enum OfficeScrollBars
        None = 0
        Office2007 = 1
        Metro = 2
    End Enum

    ''' <summary>Recebe os textos da própria grelha (ex.: o texto da linha de filtro vazia).</summary>
    Public Interface ILocalizationProvider
        Function GetLocalizedString(ByVal culture As Globalization.CultureInfo, ByVal name As String, ByVal ctrl As Object) As String
    End Interface

    Public NotInheritable Class LocalizationProvider
        Private Sub New()
        End Sub

        Public Shared Property Provider As ILocalizationProvider

        ''' <summary>Texto traduzido pelo Provider, ou sDefeito quando não há Provider ou ele devolve vazio.</summary>
        Friend Shared Function Texto(ByVal sNome As String, ByVal sDefeito As String, ByVal oControlo As Object) As String
            If Provider Is Nothing Then Return sDefeito
            Dim s As String = Provider.GetLocalizedString(Globalization.CultureInfo.CurrentUICulture, sNome, oControlo)
            If String.IsNullOrEmpty(s) Then Return sDefeito
            Return s
        End Function
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Tools

    Public Enum RibbonCaptionAlignment
        Left = 0
        Center = 1
    End Enum

End Namespace

Namespace Syncfusion.Drawing

    ''' <summary>Fundo de uma célula: só a cor sólida.</summary>
    Public Class BrushInfo
        Public Sub New(ByVal cor As Color)
            BackColor = cor
        End Sub

        Public ReadOnly Property BackColor As Color
    End Class

End Namespace

Namespace Syncfusion.Collections

    Public Class ListPropertyChangedEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace Syncfusion.Grouping

    <Flags>
    Public Enum EngineOptimizations
        None = 0
        DisableCounters = 1
        Sorting = 2
    End Enum

    Public Enum SummaryType
        DoubleAggregate = 0
    End Enum

    Public Enum RelationKind
        RelatedMasterDetails = 0
    End Enum

End Namespace

Namespace Syncfusion.Windows.Forms.Grid

    Public Enum GridHorizontalAlignment
        Left = 0
        Center = 1
        Right = 2
    End Enum

    Public Enum GridVerticalAlignment
        Top = 0
        Middle = 1
        Bottom = 2
    End Enum

    Public Enum GridShowButtons
        Hide = 0
        Show = 1
    End Enum

    <Flags>
    Public Enum GridSelectionFlags
        None = 0
        Row = 1
        AlphaBlend = 2
    End Enum

    Public Enum GridShowCurrentCellBorder
        None = 0
        HideAlways = 1
        GrayWhenLostFocus = 2
        SolidAndFilled = 3
        GlowOnEntered = 4
    End Enum

    Public Enum GridCellActivateAction
        None = 0
        ClickOnCell = 1
        DblClickOnCell = 2
    End Enum

    <Flags>
    Public Enum GridDropDownStyle
        Exclusive = 0
        Editable = 1
        AutoComplete = 2
        Resizable = 4
    End Enum

    ''' <summary>Os tipos de célula que a suite pede (CellType).</summary>
    Public NotInheritable Class GridCellTypeName
        Private Sub New()
        End Sub
        ''' <summary>
        ''' Syncfusion's GridCellTypeName has many more cell type names, such as ComboBox. This stub
        ''' keeps only these three, so a CellType name outside them has no constant here.
        ''' </summary>
        Public Const TextBox As String = "TextBox"
        Public Const CheckBox As String = "CheckBox"
        Public Const GridListControl As String = "GridListControl"
    End Class

    Public Class GridModelOptions
        Friend Dono As Grouping.GridGroupingControl

        Private mCor As Color = Color.FromArgb(64, 0, 120, 215)
        Public Property AlphaBlendSelectionColor As Color
            Get
                Return mCor
            End Get
            Set(value As Color)
                mCor = value
                If Dono IsNot Nothing Then Dono.AplicarAspeto()
            End Set
        End Property
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Grid.Grouping

    Public Enum GridListBoxSelectionColorOptions
        None = 0
        ApplySelectionColor = 1
        AlwaysShowSelectionColor = 2
        ShowSelectionAlways = 3
        BlueBackColorWhiteTextColor = 4
    End Enum

    Public Class GridTableOptions
        Friend Dono As GridGroupingControl

        Public Property AllowDragColumns As Boolean = True
        Public Property ListBoxSelectionMode As SelectionMode = SelectionMode.None
        Public Property ListBoxSelectionColorOptions As GridListBoxSelectionColorOptions

        Private mOrdenar As Boolean = True
        ''' <summary>Um clique no cabeçalho ordena pela coluna.</summary>
        Public Property AllowSortColumns As Boolean
            Get
                Return mOrdenar
            End Get
            Set(value As Boolean)
                mOrdenar = value
                Dono.AplicarAspeto()
            End Set
        End Property

        Private mSelecao As Grid.GridSelectionFlags
        ''' <summary>Row: a seleção ocupa a linha inteira.</summary>
        Public Property AllowSelection As Grid.GridSelectionFlags
            Get
                Return mSelecao
            End Get
            Set(value As Grid.GridSelectionFlags)
                mSelecao = value
                Dono.AplicarAspeto()
            End Set
        End Property
    End Class

    Public Class GridGroupOptions
        Friend Dono As GridGroupingControl

        Public Property ShowCaption As Boolean = True

        Private mFiltro As Boolean
        ''' <summary>Mostra a linha de filtro por cima dos registos.</summary>
        Public Property ShowFilterBar As Boolean
            Get
                Return mFiltro
            End Get
            Set(value As Boolean)
                mFiltro = value
                If Dono IsNot Nothing Then Dono.AplicarAspeto()
            End Set
        End Property

        Private mAntes As Boolean = True
        Private mDepois As Boolean
        ''' <summary>Com AllowNew, uma destas duas mostra a linha de registo novo (no fim).</summary>
        Public Property ShowAddNewRecordBeforeDetails As Boolean
            Get
                Return mAntes
            End Get
            Set(value As Boolean)
                mAntes = value
                If Dono IsNot Nothing Then Dono.AplicarAspeto()
            End Set
        End Property
        Public Property ShowAddNewRecordAfterDetails As Boolean
            Get
                Return mDepois
            End Get
            Set(value As Boolean)
                mDepois = value
                If Dono IsNot Nothing Then Dono.AplicarAspeto()
            End Set
        End Property
    End Class

End Namespace
