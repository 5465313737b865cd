Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("RalbeFen.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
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
        
        Friend ReadOnly Property _Default() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("_Default", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property _exitico() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_exitico", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property _NEW() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_NEW", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property _SELECT() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("_SELECT", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property AccessIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AccessIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property app() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("app", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property arrow_out() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_out", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ArrowDownStart() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ArrowDownStart", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ArrowUpStart() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ArrowUpStart", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ARW06DN() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ARW06DN", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ARW06DN1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ARW06DN1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ARW06LT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ARW06LT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ARW06LT1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ARW06LT1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ARW06RT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ARW06RT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ARW06RT1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ARW06RT1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ARW06UP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ARW06UP", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ARW06UP1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ARW06UP1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BitmapBase() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BitmapBase", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BMPImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BMPImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BoundaryBrush() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BoundaryBrush", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property brighter() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("brighter", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property camera_add() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("camera_add", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CLSDFOLD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CLSDFOLD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ColorBar() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ColorBar", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CompressedImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CompressedImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property contrastless() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("contrastless", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property contrastmore() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("contrastmore", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property cropnulls() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cropnulls", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property darker() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("darker", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DISK06() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DISK06", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DISK061() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DISK061", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DISK08() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DISK08", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property doh() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("doh", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property DRAGMOVE() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("DRAGMOVE", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property EARTH() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EARTH", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property EARTH1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EARTH1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ECW() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ECW", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ECW1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ECW1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ECWImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ECWImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ECWImage1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ECWImage1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property EVI() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EVI", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property EVI1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EVI1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property exitico() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("exitico", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property EXPLORER() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EXPLORER", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property extrapac() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("extrapac", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property EyeVisFalse() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EyeVisFalse", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property EyeVisTrue() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EyeVisTrue", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Fill() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Fill", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Filter() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Filter", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property FixedTheme() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FixedTheme", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property FOLDER03() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FOLDER03", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property folderclosed32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folderclosed32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property folderopen32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folderopen32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property FONT02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FONT02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property fruiteat() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("fruiteat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gamebeginning() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("gamebeginning", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ghosteaten() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("ghosteaten", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property GKTechIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GKTechIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property GKTechIcon3232() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GKTechIcon3232", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property GKTechIconNo6496() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GKTechIconNo6496", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property GKTechIconNo96() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GKTechIconNo96", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property GKYld() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GKYld", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property GNDVI() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GNDVI", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Gray() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gray", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property H_MOVE() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("H_MOVE", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property Hand() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hand", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Hand2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hand2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ICO00002() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ICO00002", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ICO00003() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ICO00003", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property icoMultiPoint() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icoMultiPoint", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Icon1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property interm() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("interm", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property intro() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("intro", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Invert() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invert", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Invert1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Invert1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property invincible() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("invincible", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property j2k() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("j2k", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property JPEGIMAGE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("JPEGIMAGE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property killed() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("killed", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LayerMath() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LayerMath", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property LayerMathMult() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LayerMathMult", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Layers() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Layers", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property layerToBack() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("layerToBack", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property layerToFront() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("layerToFront", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property LowerThresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LowerThresh", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property LowPassFilt() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LowPassFilt", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MAGNIFY() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("MAGNIFY", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property MAGNIFYMinus() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("MAGNIFYMinus", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property MAGNIFYPlus() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("MAGNIFYPlus", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property MapMath() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MapMath", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property measure() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("measure", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property measure_best_fit_circle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("measure_best_fit_circle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property measureline() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("measureline", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property measurepoint() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("measurepoint", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property measurepoly() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("measurepoly", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property measurerect() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("measurerect", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MIF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MIF", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property NDVI() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NDVI", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property NewFile() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NewFile", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property NewFOLD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NewFOLD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property NewSHP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NewSHP", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property NIR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NIR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Orgchart() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Orgchart", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property pacchomp() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("pacchomp", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property paceaten() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("paceaten", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property pelleteat1() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("pelleteat1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property pelleteat2() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("pelleteat2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property PENCIL() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PENCIL", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property pictures() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pictures", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Print32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Print321() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print321", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Printer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Printer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property properties() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("properties", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property properties1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("properties1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property properties2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("properties2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property QProfit2003() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("QProfit2003", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property QuickMath() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("QuickMath", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Rainbow() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Rainbow", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property rainbowico() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rainbowico", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RedX() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RedX", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Refresh", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RGB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RGB", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RGBFlat() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RGBFlat", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RULERS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RULERS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RXIIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RXIIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SAVE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SAVE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SaveSelection() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SaveSelection", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SearchNReplace() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SearchNReplace", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SECUR02A() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SECUR02A", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelecBytPoint() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelecBytPoint", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectAll() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectAll", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectClear() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectClear", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectLines() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectLines", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property selectlines1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("selectlines1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectModeAdd() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectModeAdd", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectModeReplace() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectModeReplace", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectModeSubtract() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectModeSubtract", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectPoints() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectPoints", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectPoly() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectPoly", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectPolys() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectPolys", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectRect() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectRect", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property shape_ungroup() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("shape_ungroup", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SidImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SidImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SINEWAVE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SINEWAVE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property siren() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("siren", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SNG() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SNG", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SurferG() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SurferG", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TAB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TAB", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Table() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Table", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TableSearch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TableSearch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Thresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Thresh", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TIFImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TIFImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Tile_Network() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Tile_Network", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Tile_Network1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Tile_Network1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property TileNetwork() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TileNetwork", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TRANSFRM() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TRANSFRM", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property UpperThresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UpperThresh", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property UpperThresh1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UpperThresh1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VertexEdit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VertexEdit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VI() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VI", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property W95MBX01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("W95MBX01", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property W95MBX04() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("W95MBX04", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property wand() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("wand", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property WRENCH() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("WRENCH", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Yes() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Yes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property zoom_in() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_in", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property zoom_out() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_out", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ZoomIn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZoomIn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property zoomLayer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoomLayer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ZoomOut() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZoomOut", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ZoomWindow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZoomWindow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property zshpline() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zshpline", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property zshplinez() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zshplinez", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property zshppoint() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zshppoint", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property zshppointz() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zshppointz", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property zSHPPoly() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zSHPPoly", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
