'------------------------------------------------------------------------------
' The project's strings and images (My Project\Resources.resx), strongly typed.
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BelretecCOGOPalette.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AECCCGP_MSG_ABOVE_ROW_NOT_COMPLETE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_MSG_ABOVE_ROW_NOT_COMPLETE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_MSG_UNRESOLVED_POINT() As String
            Get
                Return ResourceManager.GetString("AECCCGP_MSG_UNRESOLVED_POINT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_ANGLE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_ANGLE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_BEARING() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_BEARING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_CAPTION_CLOSE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_CAPTION_CLOSE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_CAPTION_CREATE_FROM_EXISTING_GRAPHICS() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_CAPTION_CREATE_FROM_EXISTING_GRAPHICS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_CAPTION_CREATE_NEW_TRVERSE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_CAPTION_CREATE_NEW_TRVERSE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_CAPTION_HOLD_RADIUS() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_CAPTION_HOLD_RADIUS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_CAPTION_OPEN_TRAVERSE_FILE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_CAPTION_OPEN_TRAVERSE_FILE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_CLOSURE_SUMMARY() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_CLOSURE_SUMMARY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_COGO_EDITOR() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_COGO_EDITOR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_COGO_ONLY() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_COGO_ONLY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_COGO_POINTS_ADDED_TO_DRAWING() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_COGO_POINTS_ADDED_TO_DRAWING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_DEFLECTION_ANGLE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_DEFLECTION_ANGLE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_DISTANCE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_DISTANCE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_DO_YOU_CONTINUE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_DO_YOU_CONTINUE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_EASTING() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_EASTING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_ERROR() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_ERROR_ANGLE_FROM_STRING() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_ERROR_ANGLE_FROM_STRING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_ERROR_NO_POINTS_IN_DWG() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_ERROR_NO_POINTS_IN_DWG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_EXISTING_DATA_LOST() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_EXISTING_DATA_LOST", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_HEADER_ADJUSTMENT() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_HEADER_ADJUSTMENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_HEADER_ARC() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_HEADER_ARC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_HEADER_POINT_LINE_CHORD() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_HEADER_POINT_LINE_CHORD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_HEADER_SIDE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_HEADER_SIDE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_HOLD_RADIUS_OR_ANGLE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_HOLD_RADIUS_OR_ANGLE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_NORTHING() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_NORTHING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_NO_SOLUTION_RADIUS_SMALL() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_NO_SOLUTION_RADIUS_SMALL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_PAGE_BALANCE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_PAGE_BALANCE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_PAGE_ENTRY() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_PAGE_ENTRY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_PALETTESET_COGO_EDITOR() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_PALETTESET_COGO_EDITOR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_PERIMETER() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_PERIMETER", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_PICK_ARC_POINT() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_PICK_ARC_POINT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_PICK_BEARING_DISTANCE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_PICK_BEARING_DISTANCE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_PICK_LINE_POINT() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_PICK_LINE_POINT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_PLEASE_SELECT_A_POLYLINE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_PLEASE_SELECT_A_POLYLINE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_POLYLINE_ADDED_TO_DRAWING() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_POLYLINE_ADDED_TO_DRAWING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_SELECT_A_POLYLINE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_SELECT_A_POLYLINE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_SELECT_COGO_POINT() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_SELECT_COGO_POINT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_SELECT_LOCATION() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_SELECT_LOCATION", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_SPECIFY_DIRECTION() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_SPECIFY_DIRECTION", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_SPECIFY_DISTANCE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_SPECIFY_DISTANCE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AECCCGP_STR_TURNED_ANGLE() As String
            Get
                Return ResourceManager.GetString("AECCCGP_STR_TURNED_ANGLE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Help() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
