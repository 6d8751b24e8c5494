Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("synoBex.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_000x000x0001() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_000x000x0001", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_000x060x1601() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_000x060x1601", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_080x080x0801() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_080x080x0801", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_120x120x1201() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_120x120x1201", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_160x160x1601() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_160x160x1601", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_200x000x0001() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_200x000x0001", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_200x200x2001() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_200x200x2001", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_240x240x2401() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_240x240x2401", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_255x153x0001() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_255x153x0001", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_48x48_neu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_48x48_neu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_Close_64x64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_Close_64x64", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_Close128x128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_Close128x128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_More_128x128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_More_128x128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_Open_128x128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_Open_128x128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_PresentationMode() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_PresentationMode", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_Save_128x128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_Save_128x128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_SaveAs_128x128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_SaveAs_128x128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_Settings_128x128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_Settings_128x128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon_Toolbar_Close64x64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon_Toolbar_Close64x64", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon32x32_Accept() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon32x32_Accept", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon32x32_Checkmark() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon32x32_Checkmark", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon32x32_DonTAccept() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon32x32_DonTAccept", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon32x32_Empty() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon32x32_Empty", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht ein lokalisiertes Symbol vom Typ System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property synoBex_Icon32x32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("synoBex_Icon32x32", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property synoBex2017_Backward() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synoBex2017_Backward", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property synoBex2017_FewerFrames() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synoBex2017_FewerFrames", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property synoBex2017_Forward() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synoBex2017_Forward", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property synoBex2017_Home() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synoBex2017_Home", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property synoBex2017_LessDeformation() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synoBex2017_LessDeformation", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property synoBex2017_MoreDeformation() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synoBex2017_MoreDeformation", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property synoBex2017_MoreFrames() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synoBex2017_MoreFrames", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property synoBex2017_PlayPause() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("synoBex2017_PlayPause", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Flatten_24x24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Flatten_24x24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Flatten_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Flatten_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Flatten_40x40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Flatten_40x40", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Flatten_48x48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Flatten_48x48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rechteck_KeinSchnitt_24x24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rechteck_KeinSchnitt_24x24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rechteck_KeinSchnitt_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rechteck_KeinSchnitt_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rechteck_KeinSchnitt_40x40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rechteck_KeinSchnitt_40x40", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rechteck_KeinSchnitt_48x48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rechteck_KeinSchnitt_48x48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rechteck_Schnitt_24x24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rechteck_Schnitt_24x24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rechteck_Schnitt_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rechteck_Schnitt_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rechteck_Schnitt_40x40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rechteck_Schnitt_40x40", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rechteck_Schnitt_48x48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rechteck_Schnitt_48x48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_KeinSchnitt_24x24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_KeinSchnitt_24x24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_KeinSchnitt_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_KeinSchnitt_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_KeinSchnitt_40x40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_KeinSchnitt_40x40", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_KeinSchnitt_48x48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_KeinSchnitt_48x48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_Schnitt1_24x24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_Schnitt1_24x24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_Schnitt1_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_Schnitt1_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_Schnitt1_40x40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_Schnitt1_40x40", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_Schnitt1_48x48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_Schnitt1_48x48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_Schnitt2_24x24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_Schnitt2_24x24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_Schnitt2_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_Schnitt2_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_Schnitt2_40x40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_Schnitt2_40x40", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Rund_Schnitt2_48x48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Rund_Schnitt2_48x48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Switch_24x24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Switch_24x24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Switch_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Switch_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Switch_40x40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Switch_40x40", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Switch_48x48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Switch_48x48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Unflatten_24x24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Unflatten_24x24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Unflatten_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Unflatten_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Unflatten_40x40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Unflatten_40x40", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine Bitmap vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property plfsrf_Unflatten_48x48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("plfsrf_Unflatten_48x48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht ein lokalisiertes Symbol vom Typ System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property VIEW_PlayStop() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VIEW_PlayStop", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
