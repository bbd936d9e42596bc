''' <summary>
''' The add-in's ribbons, which Globals.Ribbons builds from the factory. The add-in has no ribbon.
''' </summary>
Friend NotInheritable Class ThisRibbonCollection
    Friend Sub New(ByVal ribbonFactory As Global.Microsoft.Office.Tools.Ribbon.RibbonFactory)
    End Sub
End Class
