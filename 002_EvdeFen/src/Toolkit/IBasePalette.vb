' Groups one IPalette each for panels, buttons, menu strips and grids.
Namespace Toolkit
Public Interface IBasePalette
    Property PanelPalette As IPalette
    Property ButtonPalette As IPalette
    Property MenuStripPalette As IPalette
    Property DataGridViewPalette As IPalette
End Interface
End Namespace
