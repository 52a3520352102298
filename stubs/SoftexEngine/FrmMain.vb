' Stand-in for the maker's engine library (SoftexEngine): the host program's main window, which the
' host sets and the dialogs compare with their MdiParent.
Imports System.Windows.Forms

Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Main window"
        ''' <summary>The host program's main (MDI) window; Nothing until the host sets it.</summary>
        Public FrmMain As Form
#End Region

    End Module

End Namespace
