' Colours DataGridView elements for the grey theme, keyed mostly on the Pressed and Active states.
' The Pressed fill comes from whatever menu-strip palette the current RgManager base palette
' exposes, so it follows the active theme, while every other value is fixed here. Colour requests
' for states without a case return Red.
Imports EvdeFen.Enums
Imports EvdeFen.Toolkit

Namespace Toolkit
Public Class DataGridViewPalette_Dark
    Implements IPalette

    Public Function GetBackColor(ByVal style As Style, state As State) As Color Implements IPalette.GetBackColor
        Select Case state
            Case State.Pressed
                ' Depends on RgManager.GetBasePalette(): if PaleteType was set to a value other
                ' than Dark or TalleDor, that returns Nothing and this line throws a
                ' NullReferenceException.
                Return RgManager.GetBasePalette().MenuStripPalette.GetBackColor(style, Enums.State.Pressed)
            Case State.Active
                ' This grey is the same RGB as the grey menu strip's Active fill for Style.Base.
                Return Color.FromArgb(230, 230, 230)
        End Select
        Return Color.Red
    End Function

    Public Function GetBorderColor(ByVal style As Style, state As State) As Color Implements IPalette.GetBorderColor
        ' Style.Base darkens the border to Gray when pressed, while Alternative and Dark keep
        ' LightGray in every state.
        Select Case style
            Case Style.Base
                Select Case state
                    Case State.Pressed : Return Color.Gray
                    Case Else : Return Color.LightGray
                End Select
            Case Style.Alternative, Style.Dark
                Select Case state
                    Case State.Pressed : Return Color.LightGray
                    Case Else : Return Color.LightGray
                End Select
            Case Else : Return Color.Red
        End Select
    End Function

    Public Function GetBorderWidth(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderWidth
        Return 1
    End Function

    Public Function GetBorderRadius(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderRadius
        Return 0
    End Function

    Public Function GetContentColor(ByVal style As Style, state As State) As Color Implements IPalette.GetContentColor
        ' Only Pressed has a text colour, chosen per style: Black on Base, White on Alternative
        ' and LightGray on Dark; every other state is Red.
        Select Case style
            Case Style.Base
                Select Case state
                    Case State.Pressed : Return Color.Black
                    Case Else : Return Color.Red
                End Select
            Case Style.Alternative
                Select Case state
                    Case State.Pressed : Return Color.White
                    Case Else : Return Color.Red
                End Select
            Case Style.Dark
                Select Case state
                    Case State.Pressed : Return Color.LightGray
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
