' Colours the RG menu strip with the same exact-match scheme as the grey menu strip: no flag
' masking, per-style fills for Normal and Pressed, a single accent colour for Active, hover text
' from RgManager, and Red for any state without a case. The width is always 1 and the radius
' always 0.
Imports EvdeFen.Enums
Imports EvdeFen.Toolkit

Namespace Toolkit
Public Class MenuStripPalette_RG
    Implements IPalette

    Public Function GetBackColor(ByVal style As Style, state As State) As Color Implements IPalette.GetBackColor
        Select Case state
            Case State.Disabled
                Return Color.LightGray
            Case State.Normal
                Select Case style
                    ' These Normal fills equal the RG panel fill and the RG button border tones
                    ' for the same style.
                    Case Style.Base : Return Color.FromArgb(84, 112, 135)
                    Case Style.Alternative : Return Color.FromArgb(60, 80, 97)
                    Case Style.Dark : Return Color.FromArgb(41, 56, 70)
                    Case Else : Return Color.Red
                End Select
            Case State.Pressed
                Select Case style
                    ' Each Pressed fill is 33 steps lighter per channel than its Normal fill; for
                    ' example, Base goes from 84,112,135 to 117,145,168.
                    Case Style.Base : Return Color.FromArgb(117, 145, 168)
                    Case Style.Alternative : Return Color.FromArgb(93, 113, 130)
                    Case Style.Dark : Return Color.FromArgb(74, 89, 103)
                    Case Else : Return Color.Red
                End Select
            Case State.Active
                Select Case style
                    ' The Active fill is the same for all three styles and equals the RG button's
                    ' Base fill.
                    Case Style.Base, Style.Alternative, Style.Dark : Return Color.FromArgb(24, 179, 148)
                    Case Else : Return Color.LightGray
                End Select
        End Select
        Return Color.Red
    End Function

    ''' <summary>
    ''' A border colour exists only for Disabled and Pressed; every other state gives Red.
    ''' </summary>
    Public Function GetBorderColor(ByVal style As Style, state As State) As Color Implements IPalette.GetBorderColor
        Select Case state
            Case State.Disabled : Return Color.LightGray
            Case State.Pressed : Return Color.Gray
        End Select
        Return Color.Red
    End Function

    Public Function GetBorderWidth(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderWidth
        Select Case state
            Case State.Disabled : Return 1
        End Select
        Return 1
    End Function

    Public Function GetBorderRadius(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderRadius
        Select Case state
            Case State.Disabled : Return 0
        End Select
        Return 0
    End Function

    Public Function GetContentColor(ByVal style As Style, state As State) As Color Implements IPalette.GetContentColor
        Select Case state
            Case State.Disabled : Return Color.Gray
            Case State.Normal
                Select Case style
                    ' Normal text is an accent tone whose channels are all higher on Base, while
                    ' Alternative and Dark reuse the Active fill colour.
                    Case Style.Base : Return Color.FromArgb(61, 229, 196)
                    Case Else : Return Color.FromArgb(24, 179, 148)
                End Select
            ' Hover text is RgManager's Shared fore selected colour, which is Black by default.
            Case State.Hover : Return RgManager.GetForeSelectedColor()
            Case State.Pressed : Return Color.WhiteSmoke
            Case State.Disabled Or State.Normal
        End Select
        Return Color.Red
    End Function

    Public Function GetContentImagePosition(ByVal style As Style, state As State) As Position Implements IPalette.GetContentImagePosition
        Return Position.None
    End Function
End Class
End Namespace
