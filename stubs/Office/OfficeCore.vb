' Stand-in for Microsoft.Office.Core (the Office core type library), which no registry serves:
' the ribbon interfaces and the language settings the add-in calls.
Namespace Microsoft.Office.Core

    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ReadOnly Property Context As Object
        ReadOnly Property Tag As String
    End Interface

    Public Enum MsoAppLanguageID
        msoLanguageIDInstall = 1
        msoLanguageIDUI = 2
        msoLanguageIDHelp = 3
    End Enum

    Public Class LanguageSettings
        ''' <summary>The LCID of the installed language: the one of the current culture.</summary>
        Public ReadOnly Property LanguageID(ByVal Id As MsoAppLanguageID) As Integer
            Get
                Return System.Globalization.CultureInfo.InstalledUICulture.LCID
            End Get
        End Property
    End Class

End Namespace
