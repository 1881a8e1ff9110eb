' Supplies panel colours and geometry for a style and state: a fixed border width of 1, a radius
' of 0 and a left image position, with colours chosen per style by Select Case. Back and border
' colours return the same value for each style, so the border is drawn in the fill colour. Styles
' not listed fall back to SystemColors.Control.
Imports System.Drawing

Namespace Toolkit
Public Class PanelPalette_Dark
    Implements IPalette

    Public Function GetBackColor(ByVal style As Enums.Style, ByVal state As Enums.State) As Color Implements IPalette.GetBackColor
        ' Only a state exactly equal to Disabled returns early here. GetContentColor tests the
        ' Disabled bit instead, so a state combining Disabled with another flag gets the style
        ' colour here but disabled content colours there.
        If state = Enums.State.Disabled Then
            Return Color.LightGray
        End If
        Select Case style
            Case Enums.Style.Base
                Return Color.FromArgb(&HFFB1B1B1)
            Case Enums.Style.Alternative
                Return Color.FromArgb(&HFF717171)
            Case Enums.Style.Dark
                Return Color.FromArgb(&HFF474747)
            Case Else
                Return SystemColors.Control
        End Select
    End Function
    Public Function GetBorderColor(ByVal style As Enums.Style, ByVal state As Enums.State) As Color Implements IPalette.GetBorderColor
        If state = Enums.State.Disabled Then
            Return Color.Gray
        End If
        Select Case style
            Case Enums.Style.Base
                Return Color.FromArgb(&HFFB1B1B1)
            Case Enums.Style.Alternative
                Return Color.FromArgb(&HFF717171)
            Case Enums.Style.Dark
                Return Color.FromArgb(&HFF474747)
            Case Else
                Return SystemColors.Control
        End Select
    End Function
    Public Function GetBorderWidth(ByVal style As Enums.Style, ByVal state As Enums.State) As Integer Implements IPalette.GetBorderWidth
        Return 1
    End Function
    Public Function GetBorderRadius(ByVal style As Enums.Style, ByVal state As Enums.State) As Integer Implements IPalette.GetBorderRadius
        Return 0
    End Function
    Public Function GetContentColor(ByVal style As Enums.Style, ByVal state As Enums.State) As Color Implements IPalette.GetContentColor
        If (state And Enums.State.Disabled) = Enums.State.Disabled Then
            ' Disabled content is Gray for Base and one fixed ARGB value for every other style.
            Select Case style
                Case Enums.Style.Base
                    Return Color.Gray
                Case Else
                    Return Color.FromArgb(&HFF5E5E5E)
            End Select
        ElseIf (state And Enums.State.Hover) = Enums.State.Hover Then
            Return RgManager.GetForeSelectedColor()
        Else
            ' Reached only when neither the Disabled nor the Hover bit is set. Plain Normal gives
            ' WhiteSmoke, and any other remaining state gives Red.
            Select Case state
                Case Enums.State.Normal
                    Return Color.WhiteSmoke
                Case Else
                    Return Color.Red
            End Select
        End If
    End Function
    Public Function GetContentImagePosition(ByVal style As Enums.Style, ByVal state As Enums.State) As Enums.Position Implements IPalette.GetContentImagePosition
        Return Enums.Position.Left
    End Function
End Class
End Namespace
