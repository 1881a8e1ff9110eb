' Colours panels for the RG theme. The fill and the border depend only on Style, so the border
' matches the fill and the panel edge blends in; only an exactly Disabled border differs. Text
' colour is decided by an ordered chain of flag tests, so in a combined state the flag that is
' checked first wins.
Imports EvdeFen.Enums
Imports EvdeFen.Toolkit

Namespace Toolkit
Public Class PanelPalette_RG
    Implements IPalette

    Public Function GetBackColor(ByVal style As Style, state As State) As Color Implements IPalette.GetBackColor
        ' Both branches return the same colour for each style, so the fill does not change with
        ' state.
        Select Case state
            Case State.Disabled
                Select Case style
                    Case Style.Base : Return Color.FromArgb(84, 112, 135)
                    Case Style.Alternative : Return Color.FromArgb(60, 80, 97)
                    Case Style.Dark : Return Color.FromArgb(41, 56, 70)
                    Case Else : Return SystemColors.Control
                End Select
            Case Else
                Select Case style
                    Case Style.Base : Return Color.FromArgb(84, 112, 135)
                    Case Style.Alternative : Return Color.FromArgb(60, 80, 97)
                    Case Style.Dark : Return Color.FromArgb(41, 56, 70)
                    Case Else : Return SystemColors.Control
                End Select
        End Select
    End Function

    Public Function GetBorderColor(ByVal style As Style, state As State) As Color Implements IPalette.GetBorderColor
        ' Only the exact Disabled value gets the LightGray border; every other state uses its
        ' style's fill colour, so the edge is invisible.
        Select Case state
            Case State.Disabled : Return Color.LightGray
        End Select
        Select Case style
            Case Style.Base : Return Color.FromArgb(84, 112, 135)
            Case Style.Alternative : Return Color.FromArgb(60, 80, 97)
            Case Style.Dark : Return Color.FromArgb(41, 56, 70)
            Case Else : Return SystemColors.Control
        End Select
    End Function

    Public Function GetBorderWidth(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderWidth
        Return 1
    End Function

    Public Function GetBorderRadius(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderRadius
        Return 0
    End Function

    Public Function GetContentColor(ByVal style As Style, state As State) As Color Implements IPalette.GetContentColor
        ' Disabled is tested first, so it wins over every other flag: Disabled Or Hover gives this
        ' colour, not the hover one.
        If (state And Enums.State.Disabled) = Enums.State.Disabled Then
            Return Color.FromArgb(162, 180, 194)
        End If
        ' Hover is tested before Pressed, so Normal Or Hover Or Pressed returns RgManager's fore
        ' selected colour.
        If (state And Enums.State.Hover) = Enums.State.Hover Then
            Return RgManager.GetForeSelectedColor()
        End If
        ' Both Normal and Pressed must be set; with Hover absent, Normal Or Pressed returns
        ' RgManager's base selected colour.
        If (state And Enums.State.Normal) = Enums.State.Normal AndAlso (state And Enums.State.Pressed) = Enums.State.Pressed Then
            Return RgManager.GetBaseSelectedColor()
        End If
        ' Only the exact Normal value reaches a style colour; a state such as Normal Or Focus
        ' passes every check above and ends at Red.
        Select Case state
            Case State.Normal
                Select Case style
                    Case Style.Dark : Return Color.LightGray
                    Case Else : Return Color.WhiteSmoke
                End Select
        End Select
        Return Color.Red
    End Function

    Public Function GetContentImagePosition(ByVal style As Style, state As State) As Position Implements IPalette.GetContentImagePosition
        Return Position.Left
    End Function
End Class
End Namespace
