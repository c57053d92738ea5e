Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Qualevia.AldeTra.Kostenplanung.Resources", GetType(Resources).Assembly)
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
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_05", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_07() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_07", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_08() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_08", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_09() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_09", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_12", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_13() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_13", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_14() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_14", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_15() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_15", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_17() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_17", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_18() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_18", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_19() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_19", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_20", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_21() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_21", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_22() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_22", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_23() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_23", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_24", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_25() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_25", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_26() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_26", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property axctlistbar_27() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("axctlistbar_27", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property book_angle_pro() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("book_angle_pro", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property book_closed_pro() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("book_closed_pro", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property book_open_pro() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("book_open_pro", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property btnCallProjektverwaltung_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnCallProjektverwaltung_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property btnclearstrukturfilter() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnclearstrukturfilter", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property btndeleterot() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btndeleterot", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property btnDelStruktur_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnDelStruktur_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property btnprofilter_gelb() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnprofilter_gelb", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property btnProFilter_gelb_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnProFilter_gelb_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property btnprofilter_weiss() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnprofilter_weiss", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property btnProFilter_weiss_Image() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnProFilter_weiss_Image", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property btnprojektverwaltung() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnprojektverwaltung", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_arrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_arrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_baunr() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_baunr", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_closecol() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_closecol", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_dinnr() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_dinnr", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_dinnr_markedrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_dinnr_markedrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_dinnrfre() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_dinnrfre", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_dinnrfre_markedrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_dinnrfre_markedrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_elenrfein_blau() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_elenrfein_blau", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_elenrfein_rot() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_elenrfein_rot", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_elenrgeb_blau() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_elenrgeb_blau", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_elenrgeb_rot() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_elenrgeb_rot", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_elenrgrob_blau() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_elenrgrob_blau", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_elenrgrob_rot() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_elenrgrob_rot", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_elenrmak_blau() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_elenrmak_blau", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_elenrmak_rot() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_elenrmak_rot", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_elenrpos() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_elenrpos", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_frenr() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_frenr", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_frenrpos() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_frenrpos", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_header() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_header", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_hierarchie_empty() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_hierarchie_empty", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_hierarchie_filled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_hierarchie_filled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_kgsum() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_kgsum", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_kgsum_markedrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_kgsum_markedrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_kgsumfre() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_kgsumfre", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_kgsumfre_markedrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_kgsumfre_markedrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_lb() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_lb", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_lb_markedrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_lb_markedrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_lbfre() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_lbfre", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_lbfre_markedrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_lbfre_markedrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_losnr() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_losnr", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_newdetail() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_newdetail", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_pronr() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_pronr", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_przparent() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_przparent", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property flex_przroot() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("flex_przroot", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht ein lokalisiertes Symbol vom Typ System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property frm_AuswahlDimWahl() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("frm_AuswahlDimWahl", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht ein lokalisiertes Symbol vom Typ System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property frm_AuswahlLB() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("frm_AuswahlLB", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht ein lokalisiertes Symbol vom Typ System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property frm_bau() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("frm_bau", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht ein lokalisiertes Symbol vom Typ System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property frm_ElementkalkulationNet() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("frm_ElementkalkulationNet", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht ein lokalisiertes Symbol vom Typ System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property frm_kg() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("frm_kg", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht ein lokalisiertes Symbol vom Typ System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property frm_KostenplanungNet() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("frm_KostenplanungNet", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht ein lokalisiertes Symbol vom Typ System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property frm_los() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("frm_los", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property menumainbackground() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("menumainbackground", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property movedown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movedown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property moveup() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("moveup", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property rabismily() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rabismily", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ribbonBeenden() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ribbonBeenden", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonButtonBeendenApplicationMenuLeftQat_SmallImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonButtonBeendenApplicationMenuLeftQat_SmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonButtonCopySchaetzungAktionenQat_SmallImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonButtonCopySchaetzungAktionenQat_SmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonButtonCutSchaetzungAktionenQat_SmallImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonButtonCutSchaetzungAktionenQat_SmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonButtonDruckenKPLStartReportsQat_SmallImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonButtonDruckenKPLStartReportsQat_SmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonButtonPasteSchaetzungAktionenQat_SmallImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonButtonPasteSchaetzungAktionenQat_SmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonButtonProjektSpeichernApplicationMenuQat_SmallImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonButtonProjektSpeichernApplicationMenuQat_SmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonMenuNeuSchaetzungApplicdationMenuQat_SmallImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonMenuNeuSchaetzungApplicdationMenuQat_SmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ribbonPinned() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ribbonPinned", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ribbonProjektNeu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ribbonProjektNeu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonToggleButtonPhase_1_SmallPressedImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonToggleButtonPhase_1_SmallPressedImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonToggleButtonPhase_2_SmallPressedImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonToggleButtonPhase_2_SmallPressedImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonToggleButtonPhase_3_SmallPressedImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonToggleButtonPhase_3_SmallPressedImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonToggleButtonPhase1_SmallImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonToggleButtonPhase1_SmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonToggleButtonPhase123active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonToggleButtonPhase123active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonToggleButtonPhase2_SmallImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonToggleButtonPhase2_SmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RibbonToggleButtonPhase3_SmallImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RibbonToggleButtonPhase3_SmallImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ribbonUnpinned() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ribbonUnpinned", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_aks() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_aks", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_custom() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_custom", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_din06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_din06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_din18() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_din18", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_din81() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_din81", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_din93() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_din93", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_elemente() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_elemente", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_lb() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_lb", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_pro_closed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_pro_closed", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tree_pro_open() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tree_pro_open", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko1aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko1aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko2aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko2aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko3aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko3aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko4aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko4aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko5aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko5aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko6aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko6aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko7aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko7aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko8aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko8aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko9", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treeko9aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treeko9aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoa() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoa", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph1agewo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph1agewo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph1aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph1aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph1fertig() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph1fertig", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph1gewo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph1gewo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph2agewo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph2agewo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph2aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph2aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph2ferti() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph2ferti", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph2gewo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph2gewo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph3agewo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph3agewo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph3aktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph3aktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph3fertig() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph3fertig", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoph3gewo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoph3gewo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekov() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekov", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekox() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekox", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property treekoxaktiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("treekoxaktiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property wait_cursor1() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("wait_cursor1", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property wait_cursor2() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("wait_cursor2", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
    End Module
End Namespace
