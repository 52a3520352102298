'------------------------------------------------------------------------------
' My.Resources of ElvaTra: the images of the base dialog's buttons (Addbase). The art is missing,
' so each is a blank placeholder (Resources\blank_button.png) in My Project\Resources.resx.
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>A strongly-typed resource class, for looking up the images of this library.</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>The cached ResourceManager instance used by this class.</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ElvaTra.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>Overrides the current thread's CurrentUICulture for lookups through this class.</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property btn_cancel() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btn_cancel", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btn_ok() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btn_ok", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel_down() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancel_down", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel_over() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancel_over", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ok_down() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ok_down", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ok_over() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ok_over", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
