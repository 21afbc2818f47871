Namespace My.Resources
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
Friend Module Resources
    
    Private resourceMan As Global.System.Resources.ResourceManager
    
    Private resourceCulture As Global.System.Globalization.CultureInfo
    
    '<summary>
    '  Returns the cached ResourceManager instance used by this class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ObjLib.Resources", GetType(Resources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '<summary>
    '  Overrides the current thread's CurrentUICulture property for all
    '  resource lookups using this strongly typed resource class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend ReadOnly Property Image1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.A(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Data1() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.a(), resourceCulture)
            Return CType(obj,Byte())
        End Get
    End Property
    
    Friend ReadOnly Property Image2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.B(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.b(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image4() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.C(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image5() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.c(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image6() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.D(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image7() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.d(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image8() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.E(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image9() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.e(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image10() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.F(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image11() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.f(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image12() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.G(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image13() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.g(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image14() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.H(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image15() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.h(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.I(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image17() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.i(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image18() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.J(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image19() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.j(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image20() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.K(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image21() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.k(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image22() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.L(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image23() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.l(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image24() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.M(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image25() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.m(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image26() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.N(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image27() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.n(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image28() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.O(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image29() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.o(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image30() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.P(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image31() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.p(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.Q(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image33() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.q(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image34() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.R(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image35() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.r(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image36() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.S(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image37() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.s(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image38() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.T(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image39() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.t(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image40() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.U(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image41() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.u(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image42() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.V(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image43() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.v(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image44() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.W(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image45() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.w(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image46() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.X(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image47() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.x(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image48() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.Y(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image49() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.y(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image50() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.Z(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image51() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.z(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image52() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aA(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image53() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aa(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image54() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aB(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image55() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ab(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image56() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aC(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image57() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ac(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image58() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aD(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image59() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ad(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image60() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aE(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image61() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ae(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image62() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aF(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image63() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.af(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image64() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aG(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image65() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ag(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image66() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aH(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image67() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ah(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image68() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aI(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image69() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ai(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image70() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aJ(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image71() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aj(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image72() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aK(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image73() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ak(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image74() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aL(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image75() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.al(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image76() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aM(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image77() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.am(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image78() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aN(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image79() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.an(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image80() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aO(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image81() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ao(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image82() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aP(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image83() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ap(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image84() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aQ(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image85() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aq(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Data2() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aR(), resourceCulture)
            Return CType(obj,Byte())
        End Get
    End Property
    
    Friend ReadOnly Property Data3() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ar(), resourceCulture)
            Return CType(obj,Byte())
        End Get
    End Property
    
    Friend ReadOnly Property Data4() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aS(), resourceCulture)
            Return CType(obj,Byte())
        End Get
    End Property
    
    Friend ReadOnly Property Data5() As Byte()
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.[as](), resourceCulture)
            Return CType(obj,Byte())
        End Get
    End Property
    
    Friend ReadOnly Property Image86() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aT(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image87() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.at(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image88() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aU(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image89() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.au(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image90() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aV(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image91() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.av(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image92() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aW(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image93() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aw(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image94() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aX(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image95() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ax(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image96() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aY(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image97() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.ay(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image98() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.aZ(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image99() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.az(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image100() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.BA(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image101() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.Ba(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image102() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.BB(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image103() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.Bb(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image104() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.BC(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image105() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.Bc(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image106() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.BD(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image107() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.Bd(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image108() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.BE(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image109() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.Be(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image110() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.BF(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image111() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.Bf(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image112() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.BG(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend ReadOnly Property Image113() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject(amd.amu.Bg(), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
End Module
End Namespace
