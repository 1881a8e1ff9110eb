' Supplies the green button theme through IPalette, following the same order as the grey button
' palette: a Disabled flag mask, then exact Select Case matches on the State combination, then a
' Red fallback for anything unlisted. Hover and focus looks come from RgManager's Shared selected
' colours, so they follow the manager's properties rather than this class. Text is WhiteSmoke on
' the coloured fill and Gray when disabled.
Imports EvdeFen.Enums
Imports EvdeFen.Toolkit


Namespace Toolkit
Public Class ButtonPalete_RG
    Implements IPalette

    Public Function GetBackColor(ByVal style As Style, ByVal state As State) As Color Implements IPalette.GetBackColor
        If (state And Enums.State.Disabled) = Enums.State.Disabled Then
            ' This fill applies to any state carrying the Disabled flag, and the same RGB is the
            ' disabled text colour in PanelPalette_RG.
            Return Color.FromArgb(162, 180, 194)
        End If
        Select Case state
            Case State.Normal, _
                      State.Normal Or State.Focus
                ' Normal and Normal Or Focus share the fill for each style, for example 21,159,85
                ' for Style.Alternative, so focus is shown only through the border.
                Select Case style
                    Case Style.Base : Return Color.FromArgb(24, 179, 148)
                    Case Style.Alternative : Return Color.FromArgb(21, 159, 85)
                    Case Style.Dark : Return Color.FromArgb(17, 126, 68)
                    Case Else : Return SystemColors.Control
                End Select
            Case State.Normal Or State.Hover, _
                 State.Normal Or State.Hover Or State.Focus, _
                 State.Hover Or State.Pressed Or State.Focus
                ' Hover combinations use RgManager's base selected colour, which is Orange by
                ' default.
                Return RgManager.GetBaseSelectedColor()
            Case State.Disabled, State.Pressed Or State.Focus, State.Pressed Or State.Hover
                Return Color.FromArgb(162, 180, 194)
        End Select
        Console.WriteLine("button state:" & state.ToString())
        Return Color.Red
    End Function

    Public Function GetBorderColor(ByVal style As Style, ByVal state As State) As Color Implements IPalette.GetBorderColor

        If (state And Enums.State.Disabled) = Enums.State.Disabled Then
            Return Color.Gray
        End If
        Select Case state
            Case State.Normal, _
                 State.Normal Or State.Hover
                Select Case style
                    ' These border tones are the same RGB values that the RG menu strip uses for
                    ' its Normal fill and the RG panel uses for its fill.
                    Case Style.Base : Return Color.FromArgb(84, 112, 135)
                    Case Style.Alternative : Return Color.FromArgb(60, 80, 97)
                    Case Style.Dark : Return Color.FromArgb(41, 56, 70)
                    Case Else : Return SystemColors.Control
                End Select
            Case State.Normal Or State.Focus, _
                 State.Normal Or State.Hover Or State.Focus, _
                 State.Hover Or State.Pressed Or State.Focus
                ' Normal Or Focus switches to RgManager's border selected colour, which is what
                ' marks the focused button.
                Return RgManager.GetBorderSelectedColor()
            Case State.Disabled, State.Pressed Or State.Focus, State.Pressed Or State.Hover
                Return Color.Gray
        End Select
        Console.WriteLine("button state:" & state.ToString())
        Return Color.Red
    End Function

    Public Function GetBorderWidth(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderWidth
        If (state And Enums.State.Disabled) = Enums.State.Disabled Then
            Return 1
        End If
        ' Unlike the grey palette, unmatched states here return 1 without writing a console line.
        Select Case state
            Case State.Disabled : Return 1
            Case State.Normal, State.Normal Or State.Hover
                Return 1
            Case State.Normal Or State.Hover Or State.Focus : Return 1
            ' Only Hover Or Pressed Or Focus thickens the border to 2.
            Case State.Hover Or State.Pressed Or State.Focus : Return 2
        End Select
        Return 1
    End Function

    Public Function GetBorderRadius(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderRadius
        Return 2
    End Function

    Public Function GetContentColor(ByVal style As Style, ByVal state As State) As Color Implements IPalette.GetContentColor
        If (state And Enums.State.Disabled) = Enums.State.Disabled Then
            Return Color.Gray
        End If
        Select Case state
            ' Besides the masked Disabled case, only the exact Pressed Or Focus combination greys
            ' the text; Pressed Or Hover keeps WhiteSmoke.
            Case State.Disabled, State.Pressed Or State.Focus
                Return Color.Gray
        End Select
        Return Color.WhiteSmoke
    End Function

    Public Function GetContentImagePosition(ByVal style As Style, ByVal state As State) As Position Implements IPalette.GetContentImagePosition
        Return Position.Left
    End Function
End Class
End Namespace
