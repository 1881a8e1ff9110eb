' Supplies the grey button look: each method maps a Style and a State flag combination to a
' colour, width, radius or image position for any control that draws through IPalette. Every
' colour method first masks for the Disabled flag and then matches the whole State value exactly
' with Select Case, so only the listed combinations get a styled result. Hover and focus looks
' come from the Shared colours held by RgManager, so changing those properties on any RgManager
' restyles buttons without touching this class. Other combinations print the state to the console
' and fall back to Red.
Imports EvdeFen.Toolkit
Imports EvdeFen.Enums

Namespace Toolkit
Public Class ButtonPalete_Dark
    Implements IPalette

    Public Function GetBackColor(ByVal style As Style, ByVal state As State) As Color Implements IPalette.GetBackColor
        ' The mask catches Disabled together with any other flags, such as Disabled Or Hover,
        ' before any of the exact matches below is tried.
        If (state And Enums.State.Disabled) = Enums.State.Disabled Then
            Return Color.LightGray
        End If
        Select Case state
            Case State.Normal, _
                   State.Normal Or State.Focus
                ' Normal and Normal Or Focus share the fill, so keyboard focus shows only through
                ' the border; for example, Style.Dark with Normal Or Focus gives 183,183,183 here.
                Select Case style
                    Case Style.Base : Return Color.FromArgb(244, 244, 244)
                    Case Style.Alternative : Return Color.FromArgb(196, 196, 196)
                    Case Style.Dark : Return Color.FromArgb(183, 183, 183)
                    Case Else : Return SystemColors.Control
                End Select
            ' As in the corporate button, Pressed Or Focus and Pressed Or Hover take the disabled
            ' grey.
            Case State.Normal Or State.Hover, _
                 State.Normal Or State.Hover Or State.Focus, _
                 State.Hover Or State.Pressed Or State.Focus
                ' Reads RgManager's Shared base selected colour on every call, which is Orange
                ' until the BaseSelectedColor property changes it.
                Return RgManager.GetBaseSelectedColor()
            Case State.Disabled, State.Pressed Or State.Focus, State.Pressed Or State.Hover
                Return Color.LightGray
        End Select
        ' Reached by any combination not listed, for instance Pressed alone: the state is written
        ' to the console and Red is returned.
        Console.WriteLine(String.Format("Button state: {0}", state.ToString()))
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
                    Case Style.Base : Return Color.FromArgb(177, 177, 177)
                    Case Style.Alternative : Return Color.FromArgb(113, 113, 113)
                    Case Style.Dark : Return Color.FromArgb(71, 71, 71)
                    Case Else : Return SystemColors.Control
                End Select
            ' Unlike the fill, Normal Or Focus takes the selected border colour here, which is how
            ' focus becomes visible, while Normal Or Hover keeps the style grey.
            Case State.Normal Or State.Focus, _
                 State.Normal Or State.Hover Or State.Focus, _
                 State.Hover Or State.Pressed Or State.Focus
                Return RgManager.GetBorderSelectedColor()
            Case State.Disabled, State.Pressed Or State.Focus, State.Pressed Or State.Hover : Return Color.Gray
        End Select
        Console.WriteLine(String.Format("Button state: {0}", state.ToString()))
        Return Color.Red
    End Function

    Public Function GetBorderWidth(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderWidth
        If (state And Enums.State.Disabled) = Enums.State.Disabled Then
            Return 1
        End If

        Select Case state
            Case State.Disabled : Return 1
            Case State.Normal, _
                 State.Normal Or State.Hover
                Return 1
            Case State.Normal Or State.Hover Or State.Focus : Return 1
            ' Only the hovered, pressed and focused combination draws a 2-pixel border; every
            ' other state gets 1, including unlisted ones after the console line.
            Case State.Hover Or State.Pressed Or State.Focus : Return 2
        End Select
        Console.WriteLine(String.Format("Button state: {0}", state.ToString()))
        Return 1
    End Function

    Public Function GetBorderRadius(ByVal style As Style, ByVal state As State) As Integer Implements IPalette.GetBorderRadius
        Return 2
    End Function

    Public Function GetContentColor(ByVal style As Style, ByVal state As State) As Color Implements IPalette.GetContentColor
        ' Text is Gray for any state carrying the Disabled flag and Black for every other state.
        If (state And Enums.State.Disabled) = Enums.State.Disabled Then
            Return Color.Gray
        End If

        Select Case state
            Case State.Disabled : Return Color.Gray
        End Select
        Return Color.Black
    End Function

    Public Function GetContentImagePosition(ByVal style As Style, ByVal state As State) As Position Implements IPalette.GetContentImagePosition
        Return Position.Left
    End Function
End Class
End Namespace
