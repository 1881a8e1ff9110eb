' Holds the theme state that all palettes share: the chosen base palette, the selected colours, a
' gradient flag and two embedded icon fonts. The instance properties write straight into Shared
' fields, so any RgManager placed on a form changes the look of every control, and each actual
' change raises the Shared GlobalPaleteChanged event so listeners can repaint. Palettes read the
' values through the Shared Get functions instead of through an instance.
Imports EvdeFen.Enums
Imports EvdeFen.Toolkit
Imports System.ComponentModel
Imports System.Drawing.Text

Namespace Toolkit
<ToolboxBitmap(GetType(RgManager), "CData.RgManager.bmp")> _
Public NotInheritable Class RgManager
    Inherits Component

    ''' <summary>
    ''' MyClass.New() runs the parameterless constructor first, so InitializeComponent has already
    ''' built the components container when the instance registers with the designer container.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As IContainer)
        MyClass.New()
        If container IsNot Nothing Then
            container.Add(Me)
        End If


        pfc = New PrivateFontCollection()
        ifc = New InstalledFontCollection()
        LoadPrivateFonts({My.Resources.ionicons, My.Resources.fontawesome_webfont})
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()

        pfc = New PrivateFontCollection()
        ifc = New InstalledFontCollection()
        LoadPrivateFonts({My.Resources.ionicons, My.Resources.fontawesome_webfont})
    End Sub

    ''' <summary>
    ''' Each constructed instance replaces the Shared icon fonts, which keep its collection alive
    ''' past its Dispose. Until one instance exists they are Nothing, and GetFont for "ionicons" or
    ''' "FontAwesome" throws a NullReferenceException.
    ''' </summary>
    Private Sub LoadPrivateFonts(ByVal fonts As IEnumerable(Of Byte()))
        For Each b In fonts
            ' The array is pinned while the collection reads it.
            Dim pinned = Runtime.InteropServices.GCHandle.Alloc(b, Runtime.InteropServices.GCHandleType.Pinned)
            pfc.AddMemoryFont(pinned.AddrOfPinnedObject(), b.Length)
            pinned.Free()
        Next
        ' The Shared fonts are created only after every resource has been added, because
        ' GetFontFamily can find the icon families only once they are in pfc.
        font_ionicons = New Font(GetFontFamily("ionicons"), 16)
        font_awesome = New Font(GetFontFamily("FontAwesome"), 16)
        ' Records which collection backs the Shared fonts, so that Dispose leaves it open.
        fontsCollection = pfc
    End Sub
    ''' <summary>
    ''' Looks up a family name case-insensitively across the installed and loaded private families,
    ''' and returns Segoe UI when none matches, so an icon font that failed to load still yields a
    ''' usable Font.
    ''' </summary>
    Private Function GetFontFamily(ByVal fontName As String) As FontFamily
        If String.IsNullOrEmpty(fontName) Then
            Throw New ArgumentNullException(NameOf(RgManager), "Имя шрифта не может быть пустым.")
        End If

        ' Installed families come first in the union, so if an installed font shares its name with
        ' an embedded one, First() picks the installed family.
        Dim foundFonts = ifc.Families.Union(pfc.Families).Where(Function(font) font.Name.ToLower() = fontName.ToLower())

        If foundFonts.Any() Then
            Return foundFonts.First()
        Else
            Return New FontFamily("Segoe UI")
        End If
    End Function

    ''' <summary>
    ''' Matching here is exact and case-sensitive, unlike GetFontFamily: GetFont("fontawesome", 12)
    ''' returns Segoe UI at 12, while "FontAwesome" returns the icon family. Each call creates a new
    ''' Font that the caller owns.
    ''' </summary>
    Public Shared Function GetFont(ByVal fontName As String,
                                    ByVal emSize As Single) As Font
        Select Case fontName
            Case "ionicons" : Return New Font(font_ionicons.FontFamily, emSize)
            Case "FontAwesome" : Return New Font(font_awesome.FontFamily, emSize)
            Case Else : Return New Font("Segoe UI", emSize)
        End Select
    End Function

    <Browsable(True)>
    <Category("RH")>
    <DisplayName("RG_PaletteType")>
    Public Property PaleteType() As PaleteType
        Get
            Return _paleteType
        End Get
        Set(ByVal value As PaleteType)
            ' The palette is rebuilt and the event raised only when the value changes; any value
            ' other than Dark or TalleDor makes GetBasePalette return Nothing.
            If value <> _paleteType Then
                _paleteType = value
                Select Case _paleteType
                    Case Enums.PaleteType.Dark
                        _currentPalette = New Palette_Dark()
                    Case Enums.PaleteType.TalleDor
                        _currentPalette = New Palete_RG()

                    Case Else
                        _currentPalette = Nothing
                End Select
                OnGlobalPaletteChanged(EventArgs.Empty)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Because this field is Shared, every instance's property and GetPaleteType read one value,
    ''' and the TalleDor default matches the Palete_RG initially created for _currentPalette.
    ''' </summary>
    Private Shared _paleteType As PaleteType = Enums.PaleteType.TalleDor
    Public Shared Function GetPaleteType() As PaleteType
        Return _paleteType
    End Function

    Public Shared Function GetBasePalette() As IBasePalette
        Return _currentPalette
    End Function

    <Browsable(True)>
    <Category("RH")>
    <DisplayName("RG_BaseSelectedColor")>
    Public Property BaseSelectedColor() As Color
        Get
            Return _baseSelectedColor
        End Get
        Set(ByVal value As Color)
            ' Every colour and flag setter assigns the value and raises GlobalPaleteChanged only
            ' when it differs, so setting the same value again sends no notification.
            If _baseSelectedColor <> value Then
                _baseSelectedColor = value
                OnGlobalPaletteChanged(EventArgs.Empty)
            End If
        End Set
    End Property
    Public Shared Function GetBaseSelectedColor() As Color
        Return _baseSelectedColor
    End Function

    <Browsable(True)>
    <Category("RH")>
    <DisplayName("RG_OtherSelectedColor")>
    Public Property OtherSelectedColor() As Color
        Get
            Return _otherSelectedColor
        End Get
        Set(ByVal value As Color)
            If _otherSelectedColor <> value Then
                _otherSelectedColor = value
                OnGlobalPaletteChanged(EventArgs.Empty)
            End If
        End Set
    End Property
    Public Shared Function GetOtherSelectedColor() As Color
        Return _otherSelectedColor
    End Function

    <Browsable(True)>
    <Category("RH")>
    <DisplayName("RG_BorderSelectedColor")>
    Public Property BorderSelectedColor() As Color
        Get
            Return _borderSelectedColor
        End Get
        Set(ByVal value As Color)
            If _borderSelectedColor <> value Then
                _borderSelectedColor = value
                OnGlobalPaletteChanged(EventArgs.Empty)
            End If
        End Set
    End Property
    Public Shared Function GetBorderSelectedColor() As Color
        Return _borderSelectedColor
    End Function

    <Browsable(True)>
    <Category("RH")>
    <DisplayName("RG_GradientSelected")>
    Public Property GradientSelected() As Boolean
        Get
            Return _gradientSelected
        End Get
        Set(ByVal value As Boolean)
            If _gradientSelected <> value Then
                _gradientSelected = value
                OnGlobalPaletteChanged(EventArgs.Empty)
            End If
        End Set
    End Property
    Public Shared Function GetGradientSelected() As Boolean
        Return _gradientSelected
    End Function

    <Browsable(True)>
    <Category("RH")>
    <DisplayName("RG_ForeSelectedColor")>
    Public Property ForeSelectedColor() As Color
        Get
            Return _foreSelectedColor
        End Get
        Set(ByVal value As Color)
            If _foreSelectedColor <> value Then
                _foreSelectedColor = value
                OnGlobalPaletteChanged(EventArgs.Empty)
            End If
        End Set
    End Property
    Public Shared Function GetForeSelectedColor() As Color
        Return _foreSelectedColor
    End Function

    ''' <summary>
    ''' Handlers subscribe once for all instances and receive Nothing as the sender, so they read
    ''' the new values through the Shared Get functions.
    ''' </summary>
    Public Shared Event GlobalPaleteChanged As EventHandler

    Private Shared Sub OnGlobalPaletteChanged(ByVal empty As System.EventArgs)
        RaiseEvent GlobalPaleteChanged(Nothing, empty)
    End Sub


#Region "Private"

    Private components As IContainer
    Private pfc As PrivateFontCollection
    Private ifc As InstalledFontCollection

    Private Shared font_ionicons As Font
    Private Shared font_awesome As Font
    Private Shared fontsCollection As PrivateFontCollection

    ''' <summary>
    ''' Because this is initialised when the type loads, GetBasePalette works before any RgManager
    ''' exists, unlike GetFont for the icon fonts.
    ''' </summary>
    Private Shared _currentPalette As IBasePalette = New Palete_RG()
    Private Shared _baseSelectedColor As Color = Color.Orange
    Private Shared _otherSelectedColor As Color = Color.White
    Private Shared _borderSelectedColor As Color = Color.Orange
    Private Shared _gradientSelected As Boolean = True
    Private Shared _foreSelectedColor As Color = Color.Black

    ''' <summary>
    ''' Освобождает все используемые ресурсы.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                ' Comparing references means only the collection currently backing the Shared
                ' fonts is spared; any other instance's pfc is disposed.
                If pfc IsNot fontsCollection Then pfc.Dispose()
                ifc.Dispose()

                If (Not components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            ' This runs in Finally so the base Component cleanup happens even if disposing a
            ' collection throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region "Код, автоматически созданный конструктором компонентов"

    ''' <summary>
    ''' Требуемый метод для поддержки конструктора - не изменяйте 
    ''' содержимое данного метода при помощи редактора кода.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

#End Region

End Class
End Namespace
