Option Strict On
Option Explicit On

' The images of 003's resources, which the repository does not hold (missing art): each one is
' a blank placeholder bitmap. SharedResources forwards to these.
Namespace My.Resources

    ''' <summary>The project's images, each a blank placeholder.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        ''' <summary>A new blank (transparent) 16 x 16 bitmap.</summary>
        Private Function BlankImage() As Global.System.Drawing.Bitmap
            Return New Global.System.Drawing.Bitmap(16, 16)
        End Function

        Friend ReadOnly Property AccTable() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property Chart() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property Copy() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property DefaultImage() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property DocKVIEW() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property Document() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property EmailImg() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property KCHART() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property Left() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property MenuBtn() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property MenuBtnDown() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property MenuBtnHover() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property Paste() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property Settings_Gear_64() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property SmallCheckMark_Icon() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property SmallDelete() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property Smalladd() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property _exit() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property add() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property add_down() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property add_over() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property aim() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property browser() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property btn_cancel() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property btn_ok() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property cancel_down() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property cancel_over() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property clip() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property close() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property close_over() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property delete() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property delete_down() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property delete_over() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property dolar() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property down() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property down2() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property down3() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property edit() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property exit_down() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property exit_over() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_cd() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_green() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_green_open() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_grey() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_grey_open() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_image() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_important() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_locked() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_open() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_orange() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_orange_open() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_print() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_red() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_red_open() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_violet() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_violet_open() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_yellow() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property folder_yellow_open() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property frame_back() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property graph() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property help() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property help_down() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property help_over() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property kchart_chrt() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property khelp() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property ok_down() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property ok_over() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property pin1() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property pin2() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property print_printer() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property printer() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property progress_back() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property progress_left() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property progress_right() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property progress_tile() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property refresh() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property refresh_down() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property refresh_over() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property save() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property save_down() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property save_over() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property search() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property search_down() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property search_over() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property smallinfo() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property toolbar_tile() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property up() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property up2() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property up3() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property users() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

        Friend ReadOnly Property xmag() As Global.System.Drawing.Bitmap
            Get
                Return BlankImage()
            End Get
        End Property

    End Module

End Namespace
