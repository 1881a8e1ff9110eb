' Controls share Mono's one X connection: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program keeps one RgManager, its main window's, for its whole life; so do the tests: these
''' are made once, kept to the end of the run and never disposed.
''' </summary>
Public Module Program
    Public ReadOnly Manager As New EvdeFen.Toolkit.RgManager()
    Public ReadOnly MainWindow As New TorriLor.Main_Form With {.StartPosition = FormStartPosition.Manual, .Location = Point.Empty}
End Module
