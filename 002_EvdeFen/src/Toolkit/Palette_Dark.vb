' Holds one _Dark palette each for panels, buttons, menu strips and data grid views, all created
' in the constructor and handed out as IPalette. Setting a property casts the value back to the
' matching _Dark class with DirectCast. Any other IPalette implementation therefore throws
' InvalidCastException, while Nothing is accepted and stored.
Namespace Toolkit
Public Class Palette_Dark
    Implements IBasePalette

    Private _panelPalette As PanelPalette_Dark = Nothing
    Private _buttonPalette As ButtonPalete_Dark = Nothing
    Private _menuStripPalette As MenuStripPalette_Dark = Nothing
    Private _dataGridViewPalette As DataGridViewPalette_Dark = Nothing

    ''' <summary>
    ''' Every slot is filled here, so a getter yields Nothing only once Nothing has been assigned to
    ''' it.
    ''' </summary>
    Public Sub New()
        _panelPalette = New PanelPalette_Dark
        _buttonPalette = New ButtonPalete_Dark
        _menuStripPalette = New MenuStripPalette_Dark
        _dataGridViewPalette = New DataGridViewPalette_Dark
    End Sub

    Public Property PanelPalette() As IPalette Implements IBasePalette.PanelPalette
        Get
            Return _panelPalette
        End Get
        Set(ByVal value As IPalette)
            _panelPalette = DirectCast(value, PanelPalette_Dark)
        End Set
    End Property

    Public Property ButtonPalette() As IPalette Implements IBasePalette.ButtonPalette
        Get
            Return _buttonPalette
        End Get
        Set(ByVal value As IPalette)
            _buttonPalette = DirectCast(value, ButtonPalete_Dark)
        End Set
    End Property

    Public Property MenuStripPalette() As IPalette Implements IBasePalette.MenuStripPalette
        Get
            Return _menuStripPalette
        End Get
        Set(ByVal value As IPalette)
            _menuStripPalette = DirectCast(value, MenuStripPalette_Dark)
        End Set
    End Property

    Public Property DataGridViewPalette() As IPalette Implements IBasePalette.DataGridViewPalette
        Get
            Return _dataGridViewPalette
        End Get
        Set(ByVal value As IPalette)
            _dataGridViewPalette = DirectCast(value, DataGridViewPalette_Dark)
        End Set
    End Property
End Class
End Namespace
