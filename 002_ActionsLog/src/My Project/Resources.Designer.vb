'------------------------------------------------------------------------------
' The images of ActionsLog (My.Resources). Their art is missing, so each one is
' a blank placeholder: a plain grey box of the size the forms lay the image out at.
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Imports System.Drawing

Namespace My.Resources

    '''<summary>
    '''  The images the forms of ActionsLog show, by name.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        ''' <summary>A blank placeholder image: a light grey box with a thin border.</summary>
        Friend Function Placeholder(ByVal Width As Integer, ByVal Height As Integer) As Bitmap
            Dim Img As New Bitmap(Width, Height)
            Using G As Graphics = Graphics.FromImage(Img)
                G.Clear(Color.Gainsboro)
                G.DrawRectangle(Pens.DarkGray, 0, 0, Width - 1, Height - 1)
            End Using
            Return Img
        End Function

        '''<summary>The OK (save) button of FrmAddBase, and its pressed and hover looks.</summary>
        Friend ReadOnly Property btn_ok() As Bitmap
            Get
                Return Placeholder(82, 31)
            End Get
        End Property

        Friend ReadOnly Property ok_down() As Bitmap
            Get
                Return Placeholder(82, 31)
            End Get
        End Property

        Friend ReadOnly Property ok_over() As Bitmap
            Get
                Return Placeholder(82, 31)
            End Get
        End Property

        '''<summary>The cancel (close) button of FrmAddBase, and its pressed and hover looks.</summary>
        Friend ReadOnly Property btn_cancel() As Bitmap
            Get
                Return Placeholder(82, 31)
            End Get
        End Property

        Friend ReadOnly Property cancel_down() As Bitmap
            Get
                Return Placeholder(82, 31)
            End Get
        End Property

        Friend ReadOnly Property cancel_over() As Bitmap
            Get
                Return Placeholder(82, 31)
            End Get
        End Property

        '''<summary>The arrows of FrmSecurityLogs' filter header (collapse and expand).</summary>
        Friend ReadOnly Property down3() As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property

        Friend ReadOnly Property up3() As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property

        '''<summary>The clip of each event row, which opens the details menu.</summary>
        Friend ReadOnly Property clip() As Bitmap
            Get
                Return Placeholder(16, 16)
            End Get
        End Property

        '''<summary>FrmSecurityLogs' save (export) button, and its hover and pressed looks.</summary>
        Friend ReadOnly Property save() As Bitmap
            Get
                Return Placeholder(40, 40)
            End Get
        End Property

        Friend ReadOnly Property save_over() As Bitmap
            Get
                Return Placeholder(40, 40)
            End Get
        End Property

        Friend ReadOnly Property save_down() As Bitmap
            Get
                Return Placeholder(40, 40)
            End Get
        End Property

        '''<summary>FrmSecurityLogs' exit button, and its hover and pressed looks.</summary>
        Friend ReadOnly Property _exit() As Bitmap
            Get
                Return Placeholder(40, 40)
            End Get
        End Property

        Friend ReadOnly Property exit_hover() As Bitmap
            Get
                Return Placeholder(40, 40)
            End Get
        End Property

        Friend ReadOnly Property exit_click() As Bitmap
            Get
                Return Placeholder(40, 40)
            End Get
        End Property
    End Module
End Namespace
