' Plain stand-in for part of the Infragistics.Win.UltraWinGrid library, which can't be had:
' the layout of the grid (its bands, columns, default settings and appearances). A change to a
' setting the grid shows, or to an appearance after it was assigned, raises Changed.

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridLayout

        Private ReadOnly overrideValue As UltraGridOverride
        Private ReadOnly bandsValue As BandsCollection
        Private appearanceValue As Appearance
        Private captionVisibleValue As DefaultableBoolean
        Private autoFitStyleValue As AutoFitStyle

        Friend Event Changed As EventHandler

        Public Sub New()
            overrideValue = New UltraGridOverride(Me)
            bandsValue = New BandsCollection(Me)
            Appearance = New Appearance()
        End Sub

        ''' <summary>The appearance of the grid's background.</summary>
        Public Property Appearance() As Appearance
            Get
                Return appearanceValue
            End Get
            Set(ByVal value As Appearance)
                SwapAppearance(appearanceValue, value)
            End Set
        End Property

        Public Property AutoFitStyle() As AutoFitStyle
            Get
                Return autoFitStyleValue
            End Get
            Set(ByVal value As AutoFitStyle)
                autoFitStyleValue = value
                OnChanged()
            End Set
        End Property

        Public ReadOnly Property Bands() As BandsCollection
            Get
                Return bandsValue
            End Get
        End Property

        Public Property CaptionVisible() As DefaultableBoolean
            Get
                Return captionVisibleValue
            End Get
            Set(ByVal value As DefaultableBoolean)
                captionVisibleValue = value
                OnChanged()
            End Set
        End Property

        ''' <summary>
        ''' InterBandSpacing and MaxRowScrollRegions are only stored here, and nothing in this
        ''' stub's grid reads them. In Infragistics they set the space between bands and the number
        ''' of row scroll regions.
        ''' </summary>
        Public Property InterBandSpacing() As Integer

        Public Property MaxRowScrollRegions() As Integer

        ''' <summary>The settings of all bands.</summary>
        Public ReadOnly Property Override() As UltraGridOverride
            Get
                Return overrideValue
            End Get
        End Property

        ''' <summary>
        ''' Only stored here; this stub draws no connector lines. In Infragistics this style shapes
        ''' the lines that join related rows.
        ''' </summary>
        Public Property RowConnectorStyle() As RowConnectorStyle

        ''' <summary>Puts value in field and follows its changes instead of those of the appearance it replaces.</summary>
        Friend Sub SwapAppearance(ByRef field As Appearance, ByVal value As Appearance)
            If field IsNot Nothing Then RemoveHandler field.Changed, AddressOf OnAppearanceChanged
            field = If(value, New Appearance())
            AddHandler field.Changed, AddressOf OnAppearanceChanged
            OnChanged()
        End Sub

        Private Sub OnAppearanceChanged(ByVal sender As Object, ByVal e As EventArgs)
            OnChanged()
        End Sub

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

    End Class

    ''' <summary>The settings and appearances that apply to every band of the grid.</summary>
    Public Class UltraGridOverride

        Private ReadOnly layout As UltraGridLayout
        Private allowAddNewValue As AllowAddNew
        Private selectTypeCellValue As SelectType
        Private rowSelectorsValue As DefaultableBoolean
        Private cellAppearanceValue As Appearance
        Private headerAppearanceValue As Appearance
        Private rowAppearanceValue As Appearance
        Private rowSelectorAppearanceValue As Appearance
        Private selectedRowAppearanceValue As Appearance

        Friend Sub New(ByVal layout As UltraGridLayout)
            Me.layout = layout
            layout.SwapAppearance(cellAppearanceValue, Nothing)
            layout.SwapAppearance(headerAppearanceValue, Nothing)
            layout.SwapAppearance(rowAppearanceValue, Nothing)
            layout.SwapAppearance(rowSelectorAppearanceValue, Nothing)
            layout.SwapAppearance(selectedRowAppearanceValue, Nothing)
        End Sub

        ''' <summary>No makes the rows read-only together with SelectTypeCell None.</summary>
        Public Property AllowAddNew() As AllowAddNew
            Get
                Return allowAddNewValue
            End Get
            Set(ByVal value As AllowAddNew)
                allowAddNewValue = value
                layout.OnChanged()
            End Set
        End Property

        ''' <summary>
        ''' These settings and the other Override properties without a body are only stored and
        ''' raise no Changed. This stub's grid ignores them, while Infragistics uses them for column
        ''' moving and swapping, row summaries, cell and header borders, merged cells, row selector
        ''' width, row spacing, row selection, summaries and data error display.
        ''' </summary>
        Public Property AllowColMoving() As AllowColMoving

        Public Property AllowColSwapping() As AllowColSwapping

        Public Property AllowRowSummaries() As AllowRowSummaries

        Public Property BorderStyleCell() As UIElementBorderStyle

        Public Property BorderStyleHeader() As UIElementBorderStyle

        Public Property CellAppearance() As Appearance
            Get
                Return cellAppearanceValue
            End Get
            Set(ByVal value As Appearance)
                layout.SwapAppearance(cellAppearanceValue, value)
            End Set
        End Property

        Public Property HeaderAppearance() As Appearance
            Get
                Return headerAppearanceValue
            End Get
            Set(ByVal value As Appearance)
                layout.SwapAppearance(headerAppearanceValue, value)
            End Set
        End Property

        Public Property MergedCellStyle() As MergedCellStyle

        Public Property RowAppearance() As Appearance
            Get
                Return rowAppearanceValue
            End Get
            Set(ByVal value As Appearance)
                layout.SwapAppearance(rowAppearanceValue, value)
            End Set
        End Property

        Public Property RowSelectorAppearance() As Appearance
            Get
                Return rowSelectorAppearanceValue
            End Get
            Set(ByVal value As Appearance)
                layout.SwapAppearance(rowSelectorAppearanceValue, value)
            End Set
        End Property

        Public Property RowSelectors() As DefaultableBoolean
            Get
                Return rowSelectorsValue
            End Get
            Set(ByVal value As DefaultableBoolean)
                rowSelectorsValue = value
                layout.OnChanged()
            End Set
        End Property

        Public Property RowSelectorWidth() As Integer

        Public Property RowSpacingAfter() As Integer

        Public Property RowSpacingBefore() As Integer

        Public Property SelectedRowAppearance() As Appearance
            Get
                Return selectedRowAppearanceValue
            End Get
            Set(ByVal value As Appearance)
                layout.SwapAppearance(selectedRowAppearanceValue, value)
            End Set
        End Property

        Public Property SelectTypeCell() As SelectType
            Get
                Return selectTypeCellValue
            End Get
            Set(ByVal value As SelectType)
                selectTypeCellValue = value
                layout.OnChanged()
            End Set
        End Property

        Public Property SelectTypeRow() As SelectType

        Public Property SummaryDisplayArea() As SummaryDisplayAreas

        Public Property SupportDataErrorInfo() As SupportDataErrorInfo

    End Class

    ''' <summary>The bands of the grid: band 0 is the bound table, the next ones the tables of its child relations.</summary>
    Public Class BandsCollection

        Private ReadOnly layout As UltraGridLayout
        Private ReadOnly list As New List(Of UltraGridBand)

        Friend Sub New(ByVal layout As UltraGridLayout)
            Me.layout = layout
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridBand
            Get
                Return list(index)
            End Get
        End Property

        Friend ReadOnly Property All() As List(Of UltraGridBand)
            Get
                Return list
            End Get
        End Property

        ''' <summary>Adds a band for table, then one for each table related to it as a child.</summary>
        Friend Sub AddTable(ByVal table As DataTable)
            If list.Exists(Function(band) band.Table Is table) Then Return
            list.Add(New UltraGridBand(layout, table))
            For Each relation As DataRelation In table.ChildRelations
                AddTable(relation.ChildTable)
            Next
        End Sub

        Friend Sub Clear()
            list.Clear()
        End Sub

    End Class

    ''' <summary>The rows of one table, shown with its columns.</summary>
    Public Class UltraGridBand

        Private ReadOnly tableValue As DataTable
        Private ReadOnly columnsValue As New ColumnsCollection()

        Friend Sub New(ByVal layout As UltraGridLayout, ByVal table As DataTable)
            tableValue = table
            For Each dataColumn As DataColumn In table.Columns
                columnsValue.All.Add(New UltraGridColumn(layout, dataColumn.ColumnName))
            Next
        End Sub

        Public ReadOnly Property Columns() As ColumnsCollection
            Get
                Return columnsValue
            End Get
        End Property

        Friend ReadOnly Property Table() As DataTable
            Get
                Return tableValue
            End Get
        End Property

    End Class

    ''' <summary>The columns of a band, in the order of the table's columns.</summary>
    Public Class ColumnsCollection

        Private ReadOnly list As New List(Of UltraGridColumn)

        ''' <summary>
        ''' Columns can be looked up here only by position. Infragistics also looks them up by key.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridColumn
            Get
                Return list(index)
            End Get
        End Property

        Friend ReadOnly Property All() As List(Of UltraGridColumn)
            Get
                Return list
            End Get
        End Property

        ''' <summary>The sort of a view of the band's table: each column with a sort indicator, in column order.</summary>
        Friend Function SortExpression() As String
            Dim parts As New List(Of String)
            For Each column As UltraGridColumn In list
                If column.SortIndicator = SortIndicator.Ascending Then parts.Add("[" & column.Key & "] ASC")
            Next
            Return String.Join(", ", parts.ToArray())
        End Function

    End Class

    Public Class UltraGridColumn

        Private ReadOnly layout As UltraGridLayout
        Private ReadOnly keyValue As String
        Private widthValue As Integer
        Private sortIndicatorValue As SortIndicator

        Friend Sub New(ByVal layout As UltraGridLayout, ByVal key As String)
            Me.layout = layout
            keyValue = key
        End Sub

        ''' <summary>The name of the table column shown.</summary>
        Friend ReadOnly Property Key() As String
            Get
                Return keyValue
            End Get
        End Property

        ''' <summary>The width in pixels, or with AutoFitStyle.ResizeAllColumns the share of the grid's width.</summary>
        Public Property Width() As Integer
            Get
                Return widthValue
            End Get
            Set(ByVal value As Integer)
                widthValue = value
                layout.OnChanged()
            End Set
        End Property

        ''' <summary>Ascending sorts the band's rows by this column.</summary>
        Public Property SortIndicator() As SortIndicator
            Get
                Return sortIndicatorValue
            End Get
            Set(ByVal value As SortIndicator)
                sortIndicatorValue = value
                layout.OnChanged()
            End Set
        End Property

    End Class

End Namespace
