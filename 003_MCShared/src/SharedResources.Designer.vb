Option Strict On
Option Explicit On


Public Module SharedResources

    Public ReadOnly Property _exit() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources._exit,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property AccTable() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.AccTable,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property SettingsGear_64PX() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.Settings_Gear_64,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property add() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.add,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property add_down() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.add_down,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property add_over() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.add_over,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property aim() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.aim,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property browser() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.browser,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property btn_cancel() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.btn_cancel,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property btn_ok() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.btn_ok,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property cancel_down() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.cancel_down,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property cancel_over() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.cancel_over,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property clip() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.clip,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property close() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.close,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property close_over() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.close_over,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property DefaultImage() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.DefaultImage,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property delete() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.delete,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property delete_down() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.delete_down,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property delete_over() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.delete_over,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property DocKVIEW() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.DocKVIEW,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property Document() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.Document,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property dolar() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.dolar,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property down() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.down,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property down2() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.down2,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property down3() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.down3,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property edit() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.edit,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property EmailImg() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.EmailImg,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property exit_down() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.exit_down,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property exit_over() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.exit_over,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_cd() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_cd,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_green() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_green,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_green_open() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_green_open,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_grey() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_grey,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_grey_open() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_grey_open,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_image() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_image,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_important() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_important,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_locked() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_locked,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_open() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_open,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_orange() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_orange,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_orange_open() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_orange_open,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_print() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_print,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_red() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_red,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_red_open() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_red_open,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_violet() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_violet,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_violet_open() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_violet_open,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_yellow() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_yellow,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property folder_yellow_open() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.folder_yellow_open,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property frame_back() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.frame_back,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property graph() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.graph,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property help() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.help,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property help_down() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.help_down,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property help_over() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.help_over,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property khelp() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.khelp,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property MenuBtn() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.MenuBtn,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property MenuBtnDown() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.MenuBtnDown,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property MenuBtnHover() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.MenuBtnHover,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property ok_down() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.ok_down,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property ok_over() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.ok_over,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property pin1() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.pin1,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property pin2() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.pin2,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property print_printer() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.print_printer,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property printer() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.printer,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property progress_back() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.progress_back,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property progress_left() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.progress_left,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property progress_right() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.progress_right,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property progress_tile() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.progress_tile,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property refresh() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.refresh,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property refresh_down() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.refresh_down,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property refresh_over() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.refresh_over,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property save() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.save,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property save_down() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.save_down,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property save_over() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.save_over,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property search() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.search,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property search_down() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.search_down,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property search_over() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.search_over,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property Smalladd() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.Smalladd,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property SmallDelete() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.SmallDelete,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property toolbar_tile() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.toolbar_tile,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property up() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.up,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property up2() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.up2,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property up3() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.up3,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property users() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.users,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property xmag() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.xmag,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property Chart() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.Chart,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property KCHART() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.KCHART,System.Drawing.Bitmap)
        End Get
    End Property

    Public ReadOnly Property kchart_chrt() As System.Drawing.Bitmap
        Get
            Return CType(My.Resources.Resources.kchart_chrt,System.Drawing.Bitmap)
        End Get
    End Property

  Public ReadOnly Property Left() As System.Drawing.Bitmap
    Get
      Return CType(My.Resources.Resources.Left, System.Drawing.Bitmap)
    End Get
  End Property

  Public ReadOnly Property SmallInfo() As System.Drawing.Bitmap
    Get
      Return CType(My.Resources.Resources.smallinfo, System.Drawing.Bitmap)
    End Get
  End Property

  Public ReadOnly Property Copy() As System.Drawing.Bitmap
    Get
      Return CType(My.Resources.Resources.Copy, System.Drawing.Bitmap)
    End Get
  End Property

  Public ReadOnly Property Paste() As System.Drawing.Bitmap
    Get
      Return CType(My.Resources.Resources.Paste, System.Drawing.Bitmap)
    End Get
  End Property

  Public ReadOnly Property SmallCheckMark_ForSaveBtn() As System.Drawing.Bitmap
    Get
      Return CType(My.Resources.Resources.SmallCheckMark_Icon, System.Drawing.Bitmap)
    End Get
  End Property


End Module
