' Colours the grey menu strip. Every method matches the State value exactly, with no flag masking,
' so a combined state such as Normal Or Hover matches no case, and the colour methods return Red
' for it. Fill and text colours vary by Style for Normal and Pressed, hover text follows
' RgManager's Shared fore selected colour, and width and radius are constant.
Imports EvdeFen.Enums
Imports EvdeFen.Toolkit

Namespace Toolkit
Public Class MenuStripPalette_Dark
    Implements IPalette


    Public Function GetBackColor(ByVal style As Style, state As State) As Color Implements IPalette.GetBackColor
        Select Case state
            ' Disabled is matched exactly, so Disabled combined with another flag is not caught
            ' here.
            Case State.Disabled
                Return Color.LightGray
            Case State.Normal
                Select Case style
                    Case Style.Base : Return Color.FromArgb(177, 177, 177)
                    Case Style.Alternative : Return Color.FromArgb(113, 113, 113)
                    Case Style.Dark : Return Color.FromArgb(71, 71, 71)
                    Case Else : Return Color.Red
                End Select
            ' Each Pressed fill is 33 steps lighter per channel than the Normal fill of the same
            ' style; for example, Base goes from 177 to 210.
            Case State.Pressed
                Select Case style
                    Case Style.Base : Return Color.FromArgb(210, 210, 210)
                    Case Style.Alternative : Return Color.FromArgb(146, 146, 146)
                    Case Style.Dark : Return Color.FromArgb(104, 104, 104)
                    Case Else : Return Color.Red
                End Select
            ' Only Base has its own Active fill; Alternative, Dark and any other style get
            ' LightGray.
            Case State.Active
                Select Case style
                    Case Style.Base : Return Color.FromArgb(230, 230, 230)
                    Case Else : Return Color.LightGray
                End Select
        End Select
        ' Hover has no fill case, so a hovered item's fill is Red here.
        Return Color.Red
    End Function

    Public Function GetBorderColor(ByVal style As Style, state As State) As Color Implements IPalette.GetBorderColor
        ' A border colour is defined only for Disabled and Pressed; Normal, Hover and Active fall
        ' back to Red.
        Select Case state
            Case State.Disabled : Return Color.LightGray
            Case State.Pressed : Return Color.Gray
        End Select
        Return Color.Red
    End Function

    ''' <summary>
    ''' The width is 1 and the radius below is 0 for every state, because the Disabled case returns
    ''' the same value as the default.
    ''' </summary>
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
                    Case Style.Base : Return Color.Black
                    Case Else : Return Color.WhiteSmoke
                End Select
            ' Hover text follows RgManager.ForeSelectedColor, which stays Black unless that
            ' property is changed.
            Case State.Hover : Return RgManager.GetForeSelectedColor()
            Case State.Pressed
                Select Case style
                    ' Pressed text stays Black on the lighter Base and Alternative fills and
                    ' becomes WhiteSmoke on Dark.
                    Case Style.Base, Style.Alternative : Return Color.Black
                    Case Else : Return Color.WhiteSmoke
                End Select
            Case State.Disabled Or State.Normal
        End Select
        Return Color.Red
    End Function

    Public Function GetContentImagePosition(ByVal style As Style, state As State) As Position Implements IPalette.GetContentImagePosition
        Return Position.None
    End Function
End Class
End Namespace
