' Colours DataGridView elements for the RG theme: a Pressed fill borrowed from the current base
' palette's menu strip, a fixed Active fill, a border that ignores style, and white text when
' pressed. Other states get Red.
Imports EvdeFen.Enums
Imports EvdeFen.Toolkit

Namespace Toolkit
Public Class DataGridViewPalette_RG
    Implements IPalette

    Public Function GetBackColor(ByVal style As Style, state As State) As Color Implements IPalette.GetBackColor
        Select Case state
            Case State.Pressed
                ' Like the grey grid palette, this throws when PaleteType is neither Dark nor
                ' TalleDor, because GetBasePalette() then returns Nothing.
                Return RgManager.GetBasePalette().MenuStripPalette.GetBackColor(style, Enums.State.Pressed)
            Case State.Active
                Return Color.FromArgb(147, 169, 187)
        End Select
        Return Color.Red
    End Function

    Public Function GetBorderColor(ByVal style As Style, state As State) As Color Implements IPalette.GetBorderColor
        ' Style is ignored here, and only Pressed changes the border to WhiteSmoke.
        Select Case state
            Case State.Pressed : Return Color.WhiteSmoke
            Case Else : Return Color.LightGray
        End Select
    End Function

    Public Function GetBorderWidth(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderWidth
        Return 1
    End Function

    Public Function GetBorderRadius(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderRadius
        Return 0
    End Function

    Public Function GetContentColor(ByVal style As Style, state As State) As Color Implements IPalette.GetContentColor
        Select Case style
            ' All three known styles share White pressed text, so the style affects only whether
            ' the result is Red.
            Case Style.Base, Style.Alternative, Style.Dark
                Select Case state
                    Case State.Pressed : Return Color.White
                    Case Else : Return Color.Red
                End Select
            Case Else : Return Color.Red
        End Select
    End Function

    Public Function GetContentImagePosition(ByVal style As Style, state As State) As Position Implements IPalette.GetContentImagePosition
        ' Nothing converts to the zero value of the Position enum.
        Return Nothing
    End Function
End Class
End Namespace
