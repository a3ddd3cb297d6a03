Imports System.ComponentModel

''' <summary>
''' Settings for the Twitter feed.
''' </summary>
Friend Class frmTwitterSettings
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
