Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace wMobTrans
    
    ''' <summary>
    ''' Client for the wMobServiceSoap binding. Every operation is a document/literal wrapped call.
    ''' Invoke and BeginInvoke look up the method of this class whose name matches the string they
    ''' get. They read its SoapDocumentMethod attribute and serialise the object array by position
    ''' against that method's parameters. Parameter names become the XML element names in the
    ''' request, and XML names are case-sensitive, so renaming a parameter changes what the server
    ''' receives. Renaming a method without its string, or reordering parameters without the array,
    ''' still compiles but fails or sends wrong data at run time. The debugger steps over all of
    ''' these members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="wMobServiceSoap", [Namespace]:="http://wMobSrv/wMobService")>  _
    Public Class wMobService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each instance starts at the fixed endpoint set below. Assign Url after construction to
        ''' reach another server. Nothing in this class changes Url again, so the caller's value
        ''' stays in force for later calls.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Url is an instance property of the inherited protocol. Assigning it on one client
            ' leaves every other instance, including ones created later, at the endpoint set here.
            Me.Url = "http://server.example/wmobsrv/wmobservice.asmx"
        End Sub
        
        ''' <summary>
        ''' The attribute's first argument becomes the SOAPAction header value: the service
        ''' namespace followed by the operation name. Literal use with Wrapped style makes the
        ''' request body one element named after the operation, in RequestNamespace, with one child
        ''' per parameter. The reply is read from the matching response wrapper in
        ''' ResponseNamespace. Each synchronous operation method in this class carries an attribute
        ''' of this shape; only the action name differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiAkciiPromo", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiAkciiPromo(ByRef dsAkc As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Invoke throws on a SOAP fault or a transport failure. A False return is therefore
            ' always the server's own answer, never a lost connection. dsAkc is in the array
            ' because a ByRef parameter is also sent.
            Dim results() As Object = Me.Invoke("ZemiAkciiPromo", New Object() {dsAkc, ImeBaza})
            ' This reply layout holds throughout the class: index 0 is the return value, then one
            ' entry per ByRef parameter in declaration order. dsAkc is the only ByRef here, so it
            ' is index 1. Only the caller's variable is reassigned; other references to the
            ' DataSet passed in still point at the old object.
            dsAkc = CType(results(1),System.Data.DataSet)
            ' With Option Strict Off, nothing is checked at compile time; if the reply element
            ' cannot convert to Boolean, CType throws InvalidCastException here.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Starts ZemiAkciiPromo without blocking. dsAkc is ByVal here: it is sent, but its reply
        ''' reaches the caller only through EndZemiAkciiPromo. asyncState comes back as
        ''' IAsyncResult.AsyncState in the callback. BeginInvoke finds the call's metadata through
        ''' the method named ZemiAkciiPromo, so that method must stay.
        ''' </summary>
        Public Function BeginZemiAkciiPromo(ByVal dsAkc As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' BeginInvoke returns at once with an IAsyncResult. The argument array is built now,
            ' so ImeBaza's current value is what gets sent. dsAkc is held by reference, so its
            ' serialised content is whatever that object holds when the request is written.
            Return Me.BeginInvoke("ZemiAkciiPromo", New Object() {dsAkc, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pass the IAsyncResult from BeginZemiAkciiPromo, once. EndInvoke waits if the call is
        ''' still running and rethrows here any fault the call raised. The reply indices match the
        ''' synchronous form.
        ''' </summary>
        Public Function EndZemiAkciiPromo(ByVal asyncResult As System.IAsyncResult, ByRef dsAkc As System.Data.DataSet) As Boolean
            ' The handle must be the one BeginZemiAkciiPromo returned. EndInvoke hands back an
            ' array of the same shape Invoke returns synchronously.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' If the reply slot holds Nothing, CType to a class type yields Nothing and dsAkc
            ' becomes Nothing, so a caller should test it before reading tables.
            dsAkc = CType(results(1),System.Data.DataSet)
            ' The Boolean is read after the output, so dsAkc has already been replaced whether the
            ' answer is True or False.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' wSifPat and ImeBaza go in. dsDobieni is ByRef, so it is sent as it stands and replaced
        ''' by results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiDobieniDokumenti", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiDobieniDokumenti(ByVal wSifPat As String, ByRef dsDobieni As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots are wSifPat 0, dsDobieni 1, ImeBaza 2. The reply has no slots for
            ' ByVal inputs, so dsDobieni is at 1 in both arrays only because wSifPat is its one
            ' predecessor. Moving wSifPat after it would leave the reply index unchanged but
            ' change the request order.
            Dim results() As Object = Me.Invoke("ZemiDobieniDokumenti", New Object() {wSifPat, dsDobieni, ImeBaza})
            ' The caller's variable is pointed at the DataSet built from the reply; if that slot
            ' holds Nothing, dsDobieni ends as Nothing.
            dsDobieni = CType(results(1),System.Data.DataSet)
            ' results(0) is the operation's own result element.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsDobieni is ByVal in this form; the server's DataSet arrives only through
        ''' EndZemiDobieniDokumenti.
        ''' </summary>
        Public Function BeginZemiDobieniDokumenti(ByVal wSifPat As String, ByVal dsDobieni As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The callback, when not Nothing, runs once the call completes, on whichever thread
            ' completes it, which need not be the caller's thread.
            Return Me.BeginInvoke("ZemiDobieniDokumenti", New Object() {wSifPat, dsDobieni, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The only way to collect both the Boolean and the new dsDobieni from
        ''' BeginZemiDobieniDokumenti is through the handle it returned.
        ''' </summary>
        Public Function EndZemiDobieniDokumenti(ByVal asyncResult As System.IAsyncResult, ByRef dsDobieni As System.Data.DataSet) As Boolean
            ' If the call has already finished, for example when this is called from inside the
            ' callback, EndInvoke returns without waiting.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Slot 1 is dsDobieni, as in the synchronous form.
            dsDobieni = CType(results(1),System.Data.DataSet)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsInvPop is ByVal and only goes out. dsRezultat, second in the signature, is the single
        ''' ByRef and comes back at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiInvPopis", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiInvPopis(ByVal dsInvPop As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsInvPop 0, dsRezultat 1, ImeBaza 2. Reply slots: Boolean 0,
            ' dsRezultat 1. Here the ByRef is at the same position in both arrays.
            Dim results() As Object = Me.Invoke("PratiInvPopis", New Object() {dsInvPop, dsRezultat, ImeBaza})
            ' dsInvPop is not touched after the call; only dsRezultat is reassigned.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' A False here comes from the server's own result element; transport and fault errors
            ' surface as exceptions from Invoke instead.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiInvPopis. dsRezultat is ByVal, so whatever it holds is sent,
        ''' and the caller's variable is left alone until EndPratiInvPopis runs.
        ''' </summary>
        Public Function BeginPratiInvPopis(ByVal dsInvPop As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both DataSets are placed in the array by reference; neither is copied here.
            Return Me.BeginInvoke("PratiInvPopis", New Object() {dsInvPop, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pass the handle returned by BeginPratiInvPopis; dsRezultat receives the reply DataSet.
        ''' </summary>
        Public Function EndPratiInvPopis(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Waits for completion if the call is still in progress and rethrows any fault the
            ' server raised.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat, as in PratiInvPopis.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' results(0) is converted to Boolean; with Option Strict Off, a value that cannot
            ' convert throws here.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Returns two DataSets, dsDokr and dsStavr. Both are ByRef, so both are also sent with
        ''' their current contents. KlkPrethDena is the only Integer input; all the others are
        ''' strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiMatDok", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiMatDok(ByRef dsDokr As System.Data.DataSet, ByRef dsStavr As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Pat As String, ByVal KoiOe As String, ByVal KoiTipDok As String, ByVal KlkPrethDena As Integer, ByVal Sifra_Kup As String) As Boolean
            ' results(1) is dsDokr and results(2) is dsStavr, in signature order. Both are cast to
            ' DataSet, so swapping the two indices would compile and hand each variable the
            ' other's data.
            Dim results() As Object = Me.Invoke("ZemiMatDok", New Object() {dsDokr, dsStavr, ImeBaza, Sifra_Pat, KoiOe, KoiTipDok, KlkPrethDena, Sifra_Kup})
            ' Worked layout: request {dsDokr, dsStavr, ImeBaza, Sifra_Pat, KoiOe, KoiTipDok,
            ' KlkPrethDena, Sifra_Kup}, reply {Boolean, dsDokr, dsStavr}. The six ByVal values
            ' have no reply slots.
            dsDokr = CType(results(1),System.Data.DataSet)
            ' If the reply lacks this slot's value, dsStavr becomes Nothing independently of
            ' dsDokr.
            dsStavr = CType(results(2),System.Data.DataSet)
            ' Read last, after both DataSets are stored.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form. dsDokr and dsStavr are sent as given; both replies come only through
        ''' EndZemiMatDok.
        ''' </summary>
        Public Function BeginZemiMatDok(ByVal dsDokr As System.Data.DataSet, ByVal dsStavr As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Pat As String, ByVal KoiOe As String, ByVal KoiTipDok As String, ByVal KlkPrethDena As Integer, ByVal Sifra_Kup As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' KlkPrethDena is boxed into the array as an Integer; the other inputs go in as given.
            Return Me.BeginInvoke("ZemiMatDok", New Object() {dsDokr, dsStavr, ImeBaza, Sifra_Pat, KoiOe, KoiTipDok, KlkPrethDena, Sifra_Kup}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' dsDokr is index 1 and dsStavr is index 2, as in the synchronous form.
        ''' </summary>
        Public Function EndZemiMatDok(ByVal asyncResult As System.IAsyncResult, ByRef dsDokr As System.Data.DataSet, ByRef dsStavr As System.Data.DataSet) As Boolean
            ' Blocks until the call started by BeginZemiMatDok finishes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' dsDokr is assigned first; if it throws, dsStavr keeps its old value.
            dsDokr = CType(results(1),System.Data.DataSet)
            ' Index 2 holds the second ByRef output, dsStavr.
            dsStavr = CType(results(2),System.Data.DataSet)
            ' results(0) is the Boolean result of ZemiMatDok.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsZal is replaced by results(1). Sifra_Oe is only an input here, whereas ZemiOdOrgEd
        ''' takes a parameter of that name ByRef and overwrites it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PregledZaliha", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PregledZaliha(ByRef dsZal As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Oe As String) As Boolean
            ' Request slots: dsZal 0, ImeBaza 1, Sifra_Oe 2. The reply has only the Boolean and
            ' dsZal.
            Dim results() As Object = Me.Invoke("PregledZaliha", New Object() {dsZal, ImeBaza, Sifra_Oe})
            ' dsZal is replaced by the reply object; a Nothing in that slot leaves the variable as
            ' Nothing.
            dsZal = CType(results(1),System.Data.DataSet)
            ' The Boolean answer is the last thing read.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PregledZaliha. dsZal is ByVal, so the reply reaches the caller only
        ''' through EndPregledZaliha.
        ''' </summary>
        Public Function BeginPregledZaliha(ByVal dsZal As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Oe As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' ImeBaza and Sifra_Oe are adjacent Strings; the array order here must match the
            ' synchronous form, or the values go out under each other's element names.
            Return Me.BeginInvoke("PregledZaliha", New Object() {dsZal, ImeBaza, Sifra_Oe}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Takes the handle from BeginPregledZaliha and writes the reply DataSet into dsZal.
        ''' </summary>
        Public Function EndPregledZaliha(ByVal asyncResult As System.IAsyncResult, ByRef dsZal As System.Data.DataSet) As Boolean
            ' EndInvoke waits if needed and rethrows a server fault here, not in the callback.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 matches PregledZaliha.
            dsZal = CType(results(1),System.Data.DataSet)
            ' results(0) is returned as Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Both outputs are ByRef scalars: Sifra_Oe as String and DefDenaPrevzMob as Integer. Their
        ''' current values go to the server before the reply overwrites them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiOdOrgEd", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiOdOrgEd(ByRef Sifra_Oe As String, ByRef DefDenaPrevzMob As Integer, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Oe 0, DefDenaPrevzMob 1, ImeBaza 2. Reply slots: Boolean 0,
            ' Sifra_Oe 1, DefDenaPrevzMob 2. Both ByRef values lead the signature, so their
            ' indices shift up by one from request to reply.
            Dim results() As Object = Me.Invoke("ZemiOdOrgEd", New Object() {Sifra_Oe, DefDenaPrevzMob, ImeBaza})
            ' results(1) is Sifra_Oe and results(2) is DefDenaPrevzMob. Each assignment happens on
            ' its own, so if the Integer cast on the next line throws, Sifra_Oe has already been
            ' changed.
            Sifra_Oe = CType(results(1),String)
            ' If the slot holds Nothing, CType to Integer gives 0, so a missing value reads the
            ' same as a zero from the server.
            DefDenaPrevzMob = CType(results(2),Integer)
            ' The Boolean is read after both outputs are stored.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form. Sifra_Oe and DefDenaPrevzMob are sent as given; the new values come
        ''' only through EndZemiOdOrgEd.
        ''' </summary>
        Public Function BeginZemiOdOrgEd(ByVal Sifra_Oe As String, ByVal DefDenaPrevzMob As Integer, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' DefDenaPrevzMob is an Integer and is boxed into the array; Sifra_Oe and ImeBaza go
            ' as String references.
            Return Me.BeginInvoke("ZemiOdOrgEd", New Object() {Sifra_Oe, DefDenaPrevzMob, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Index 1 is Sifra_Oe and index 2 is DefDenaPrevzMob, the same as the synchronous form.
        ''' </summary>
        Public Function EndZemiOdOrgEd(ByVal asyncResult As System.IAsyncResult, ByRef Sifra_Oe As String, ByRef DefDenaPrevzMob As Integer) As Boolean
            ' Blocks until the call begun by BeginZemiOdOrgEd completes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' A Nothing in slot 1 leaves Sifra_Oe as Nothing.
            Sifra_Oe = CType(results(1),String)
            ' A Nothing in slot 2 gives 0 for DefDenaPrevzMob.
            DefDenaPrevzMob = CType(results(2),Integer)
            ' results(0) is the operation's Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Four String inputs are followed by two ByRef outputs: dsSalda at results(1) and sGreska
        ''' at results(2). sGreska's incoming value is sent as well.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PrevzSaldaPoDivizii", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PrevzSaldaPoDivizii(ByVal Sifra_Pat As String, ByVal Sifra_Kup As String, ByVal Divizija As String, ByVal ImeBaza As String, ByRef dsSalda As System.Data.DataSet, ByRef sGreska As String) As Boolean
            ' Request slots 0 to 5 follow the signature; dsSalda and sGreska are at 4 and 5 going
            ' out but at 1 and 2 coming back, because the four String inputs drop out of the
            ' reply.
            Dim results() As Object = Me.Invoke("PrevzSaldaPoDivizii", New Object() {Sifra_Pat, Sifra_Kup, Divizija, ImeBaza, dsSalda, sGreska})
            ' dsSalda is taken from slot 1 even though it is fifth in the signature.
            dsSalda = CType(results(1),System.Data.DataSet)
            ' sGreska is replaced even when the Boolean is True; a caller cannot tell from this
            ' code alone whether its value is meaningful.
            sGreska = CType(results(2),String)
            ' results(0) converted to Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form. dsSalda and sGreska go out as given; their replies come only through
        ''' EndPrevzSaldaPoDivizii.
        ''' </summary>
        Public Function BeginPrevzSaldaPoDivizii(ByVal Sifra_Pat As String, ByVal Sifra_Kup As String, ByVal Divizija As String, ByVal ImeBaza As String, ByVal dsSalda As System.Data.DataSet, ByVal sGreska As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The six inputs are packed in the same order as the synchronous call.
            Return Me.BeginInvoke("PrevzSaldaPoDivizii", New Object() {Sifra_Pat, Sifra_Kup, Divizija, ImeBaza, dsSalda, sGreska}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' dsSalda is index 1 and sGreska is index 2.
        ''' </summary>
        Public Function EndPrevzSaldaPoDivizii(ByVal asyncResult As System.IAsyncResult, ByRef dsSalda As System.Data.DataSet, ByRef sGreska As String) As Boolean
            ' Takes the handle from BeginPrevzSaldaPoDivizii and waits if the reply is not yet in.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Assigned first, so a failing cast on sGreska leaves dsSalda already replaced.
            dsSalda = CType(results(1),System.Data.DataSet)
            ' Slot 2 is sGreska.
            sGreska = CType(results(2),String)
            ' Returns the Boolean at slot 0.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Only dsCenP and ImeBaza go in, and dsCenP comes back at results(1). It has the same
        ''' signature as ZemiCenPoPodgr but is a separate operation with its own action name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiCenPoPodgrICenovnik", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiCenPoPodgrICenovnik(ByRef dsCenP As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Two request slots: dsCenP 0, ImeBaza 1. The reply has the Boolean and dsCenP.
            Dim results() As Object = Me.Invoke("ZemiCenPoPodgrICenovnik", New Object() {dsCenP, ImeBaza})
            ' dsCenP becomes the DataSet from the reply, or Nothing if that slot is empty.
            dsCenP = CType(results(1),System.Data.DataSet)
            ' The Boolean is read after the output.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiCenPoPodgrICenovnik; the action string here must match that
        ''' method's name exactly for BeginInvoke to find its attribute.
        ''' </summary>
        Public Function BeginZemiCenPoPodgrICenovnik(ByVal dsCenP As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' dsCenP is placed in the array by reference.
            Return Me.BeginInvoke("ZemiCenPoPodgrICenovnik", New Object() {dsCenP, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes a call started by BeginZemiCenPoPodgrICenovnik and fills dsCenP.
        ''' </summary>
        Public Function EndZemiCenPoPodgrICenovnik(ByVal asyncResult As System.IAsyncResult, ByRef dsCenP As System.Data.DataSet) As Boolean
            ' Waits if the call is still running; a server fault is rethrown here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 as in the synchronous form.
            dsCenP = CType(results(1),System.Data.DataSet)
            ' Returns results(0) as Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiCenPoPodgrICenovnik. The name string passed to Invoke and the
        ''' matching action alone decide which server operation runs; the arguments do not.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiCenPoPodgr", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiCenPoPodgr(ByRef dsCenP As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Same two-slot request as ZemiCenPoPodgrICenovnik; only the string "ZemiCenPoPodgr"
            ' routes it to this operation's attribute.
            Dim results() As Object = Me.Invoke("ZemiCenPoPodgr", New Object() {dsCenP, ImeBaza})
            ' dsCenP is replaced, or set to Nothing if the reply slot is empty.
            dsCenP = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean result element.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiCenPoPodgr. Passing a handle from this method to
        ''' EndZemiCenPoPodgrICenovnik would read the same index layout but belong to a different
        ''' operation.
        ''' </summary>
        Public Function BeginZemiCenPoPodgr(ByVal dsCenP As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' dsCenP goes out by reference together with ImeBaza.
            Return Me.BeginInvoke("ZemiCenPoPodgr", New Object() {dsCenP, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Use with the handle from BeginZemiCenPoPodgr.
        ''' </summary>
        Public Function EndZemiCenPoPodgr(ByVal asyncResult As System.IAsyncResult, ByRef dsCenP As System.Data.DataSet) As Boolean
            ' EndInvoke blocks until completion if necessary.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Slot 1 is dsCenP.
            dsCenP = CType(results(1),System.Data.DataSet)
            ' Slot 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsSpecR is sent and replaced by results(1); ImeBaza is the only other input.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiSpecRabat", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiSpecRabat(ByRef dsSpecR As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsSpecR 0, ImeBaza 1.
            Dim results() As Object = Me.Invoke("ZemiSpecRabat", New Object() {dsSpecR, ImeBaza})
            ' The caller's variable is reassigned from slot 1; a Nothing there leaves dsSpecR as
            ' Nothing.
            dsSpecR = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean result.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiSpecRabat; the reply DataSet arrives only through
        ''' EndZemiSpecRabat.
        ''' </summary>
        Public Function BeginZemiSpecRabat(ByVal dsSpecR As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The state object is not sent; it is handed back on the IAsyncResult.
            Return Me.BeginInvoke("ZemiSpecRabat", New Object() {dsSpecR, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiSpecRabat and replaces dsSpecR.
        ''' </summary>
        Public Function EndZemiSpecRabat(ByVal asyncResult As System.IAsyncResult, ByRef dsSpecR As System.Data.DataSet) As Boolean
            ' Rethrows any fault raised by the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 matches ZemiSpecRabat.
            dsSpecR = CType(results(1),System.Data.DataSet)
            ' results(0) converted to Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' No ImeBaza is sent, unlike ZemiArtikliZaPopis. KlkDenaNazad is a String here, while most
        ''' methods take KlkDena as Integer; with Option Strict Off an Integer argument converts to
        ''' String without a warning. aktiv is last and is the only Boolean. dsArt returns at
        ''' results(1) and Greska at results(2).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiArtikliZaPopisNovo", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiArtikliZaPopisNovo(ByVal cnString As String, ByVal OrgEd As String, ByVal KlkDenaNazad As String, ByRef dsArt As System.Data.DataSet, ByRef Greska As String, ByVal aktiv As Boolean) As Boolean
            ' Request slots: cnString 0, OrgEd 1, KlkDenaNazad 2, dsArt 3, Greska 4, aktiv 5.
            ' Reply slots: Boolean 0, dsArt 1, Greska 2. Worked shift: dsArt moves from 3 to 1,
            ' Greska from 4 to 2.
            Dim results() As Object = Me.Invoke("ZemiArtikliZaPopisNovo", New Object() {cnString, OrgEd, KlkDenaNazad, dsArt, Greska, aktiv})
            ' dsArt is taken from slot 1, not from its request position.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Greska is replaced from slot 2; a Nothing there leaves it as Nothing.
            Greska = CType(results(2),String)
            ' The Boolean is read after both outputs.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiArtikliZaPopisNovo. dsArt and Greska are ByVal here, so they
        ''' are only sent.
        ''' </summary>
        Public Function BeginZemiArtikliZaPopisNovo(ByVal cnString As String, ByVal OrgEd As String, ByVal KlkDenaNazad As String, ByVal dsArt As System.Data.DataSet, ByVal Greska As String, ByVal aktiv As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' aktiv is boxed as a Boolean in the last slot.
            Return Me.BeginInvoke("ZemiArtikliZaPopisNovo", New Object() {cnString, OrgEd, KlkDenaNazad, dsArt, Greska, aktiv}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pass the handle from BeginZemiArtikliZaPopisNovo; dsArt and Greska receive the reply.
        ''' </summary>
        Public Function EndZemiArtikliZaPopisNovo(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet, ByRef Greska As String) As Boolean
            ' Blocks until the reply arrives if the call is still running.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' dsArt is assigned before Greska.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Slot 2 is Greska.
            Greska = CType(results(2),String)
            ' Slot 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ImeBaza is first here, not last as in most operations. dsArt returns at results(1) and
        ''' Greska at results(2). KlkDenaNazad is a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiArtikliZaPopis", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiArtikliZaPopis(ByVal ImeBaza As String, ByVal cnString As String, ByVal OrgEd As String, ByVal KlkDenaNazad As String, ByRef dsArt As System.Data.DataSet, ByRef Greska As String) As Boolean
            ' Request slots: ImeBaza 0, cnString 1, OrgEd 2, KlkDenaNazad 3, dsArt 4, Greska 5.
            ' Only dsArt and Greska come back, at 1 and 2.
            Dim results() As Object = Me.Invoke("ZemiArtikliZaPopis", New Object() {ImeBaza, cnString, OrgEd, KlkDenaNazad, dsArt, Greska})
            ' dsArt moves from request slot 4 to reply slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Greska moves from request slot 5 to reply slot 2.
            Greska = CType(results(2),String)
            ' Returns the Boolean result.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiArtikliZaPopis. Its first four Strings are positional, so the
        ''' order here has to track the synchronous signature.
        ''' </summary>
        Public Function BeginZemiArtikliZaPopis(ByVal ImeBaza As String, ByVal cnString As String, ByVal OrgEd As String, ByVal KlkDenaNazad As String, ByVal dsArt As System.Data.DataSet, ByVal Greska As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The array is built in the same order as the synchronous Invoke call.
            Return Me.BeginInvoke("ZemiArtikliZaPopis", New Object() {ImeBaza, cnString, OrgEd, KlkDenaNazad, dsArt, Greska}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiArtikliZaPopis; dsArt and Greska get the reply values.
        ''' </summary>
        Public Function EndZemiArtikliZaPopis(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet, ByRef Greska As String) As Boolean
            ' EndInvoke waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 2 is Greska.
            Greska = CType(results(2),String)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same shape as ZemiArtikliZaPopis, with dsBar as the DataSet output at results(1) and
        ''' Greska at results(2).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiABarkodZaPopis", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiABarkodZaPopis(ByVal ImeBaza As String, ByVal cnString As String, ByVal OrgEd As String, ByVal KlkDenaNazad As String, ByRef dsBar As System.Data.DataSet, ByRef Greska As String) As Boolean
            ' Same six-slot request as ZemiArtikliZaPopis with dsBar in slot 4. The reply puts
            ' dsBar at 1 and Greska at 2.
            Dim results() As Object = Me.Invoke("ZemiABarkodZaPopis", New Object() {ImeBaza, cnString, OrgEd, KlkDenaNazad, dsBar, Greska})
            ' A Nothing in slot 1 leaves dsBar as Nothing.
            dsBar = CType(results(1),System.Data.DataSet)
            ' Greska is overwritten from slot 2.
            Greska = CType(results(2),String)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiABarkodZaPopis; dsBar and Greska are sent as given and not
        ''' written back here.
        ''' </summary>
        Public Function BeginZemiABarkodZaPopis(ByVal ImeBaza As String, ByVal cnString As String, ByVal OrgEd As String, ByVal KlkDenaNazad As String, ByVal dsBar As System.Data.DataSet, ByVal Greska As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Array order matches the synchronous call.
            Return Me.BeginInvoke("ZemiABarkodZaPopis", New Object() {ImeBaza, cnString, OrgEd, KlkDenaNazad, dsBar, Greska}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pass the handle from BeginZemiABarkodZaPopis.
        ''' </summary>
        Public Function EndZemiABarkodZaPopis(ByVal asyncResult As System.IAsyncResult, ByRef dsBar As System.Data.DataSet, ByRef Greska As String) As Boolean
            ' Waits for completion and rethrows a fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' dsBar from slot 1.
            dsBar = CType(results(1),System.Data.DataSet)
            ' Greska from slot 2.
            Greska = CType(results(2),String)
            ' Boolean from slot 0.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same shape as ZemiArtikliZaPopisNovo: no ImeBaza and aktiv last. Its DataSet output is
        ''' also named dsArt and comes back at results(1), with Greska at results(2).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiABarkodZaPopisNovo", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiABarkodZaPopisNovo(ByVal cnString As String, ByVal OrgEd As String, ByVal KlkDenaNazad As String, ByRef dsArt As System.Data.DataSet, ByRef Greska As String, ByVal aktiv As Boolean) As Boolean
            ' Request slots: cnString 0, OrgEd 1, KlkDenaNazad 2, dsArt 3, Greska 4, aktiv 5. The
            ' reply carries only the Boolean, dsArt and Greska.
            Dim results() As Object = Me.Invoke("ZemiABarkodZaPopisNovo", New Object() {cnString, OrgEd, KlkDenaNazad, dsArt, Greska, aktiv})
            ' dsArt comes from slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Greska comes from slot 2.
            Greska = CType(results(2),String)
            ' The Boolean is read last.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiABarkodZaPopisNovo; aktiv stays the last argument before
        ''' callback.
        ''' </summary>
        Public Function BeginZemiABarkodZaPopisNovo(ByVal cnString As String, ByVal OrgEd As String, ByVal KlkDenaNazad As String, ByVal dsArt As System.Data.DataSet, ByVal Greska As String, ByVal aktiv As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' aktiv is boxed as Boolean in slot 5.
            Return Me.BeginInvoke("ZemiABarkodZaPopisNovo", New Object() {cnString, OrgEd, KlkDenaNazad, dsArt, Greska, aktiv}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the reply of BeginZemiABarkodZaPopisNovo into dsArt and Greska.
        ''' </summary>
        Public Function EndZemiABarkodZaPopisNovo(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet, ByRef Greska As String) As Boolean
            ' Blocks until the call finishes if it has not yet.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 2 is Greska.
            Greska = CType(results(2),String)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Only cnString and wSifOe are pure inputs. Datum, Oe, IdPopis and Greska are all ByRef,
        ''' so their current values are sent and then replaced. Datum is a Date value type, so even
        ''' an unset one goes out as Date's default value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/NajdiPoslPopis", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NajdiPoslPopis(ByVal cnString As String, ByVal wSifOe As String, ByRef Datum As Date, ByRef Oe As Integer, ByRef IdPopis As Integer, ByRef Greska As String) As Boolean
            ' There are four outputs after the Boolean: results(1) is Datum, results(2) is Oe,
            ' results(3) is IdPopis and results(4) is Greska. Indexes 2 and 3 are both cast to
            ' Integer, so mixing up Oe and IdPopis here would compile and go unnoticed.
            Dim results() As Object = Me.Invoke("NajdiPoslPopis", New Object() {cnString, wSifOe, Datum, Oe, IdPopis, Greska})
            ' If the slot holds Nothing, CType to Date gives Date's default value, which the
            ' caller cannot tell apart from a real default sent by the server.
            Datum = CType(results(1),Date)
            ' A Nothing here becomes 0.
            Oe = CType(results(2),Integer)
            ' IdPopis is read from slot 3; a Nothing here also becomes 0.
            IdPopis = CType(results(3),Integer)
            ' Greska comes from slot 4, after all three value-type outputs.
            Greska = CType(results(4),String)
            ' The Boolean is returned after all four outputs are stored.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form. Datum, Oe, IdPopis and Greska are ByVal here; their replies come only
        ''' through EndNajdiPoslPopis.
        ''' </summary>
        Public Function BeginNajdiPoslPopis(ByVal cnString As String, ByVal wSifOe As String, ByVal Datum As Date, ByVal Oe As Integer, ByVal IdPopis As Integer, ByVal Greska As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Datum, Oe and IdPopis are value types and are boxed into the array, so later changes
            ' to the caller's variables do not affect what is sent.
            Return Me.BeginInvoke("NajdiPoslPopis", New Object() {cnString, wSifOe, Datum, Oe, IdPopis, Greska}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Same four indices as NajdiPoslPopis. The assignments run in order, so a failing cast
        ''' leaves the earlier arguments already overwritten.
        ''' </summary>
        Public Function EndNajdiPoslPopis(ByVal asyncResult As System.IAsyncResult, ByRef Datum As Date, ByRef Oe As Integer, ByRef IdPopis As Integer, ByRef Greska As String) As Boolean
            ' Pass the handle from BeginNajdiPoslPopis.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Slot 1 is Datum; a Nothing gives Date's default value.
            Datum = CType(results(1),Date)
            ' Slot 2 is Oe.
            Oe = CType(results(2),Integer)
            ' Slot 3 is IdPopis.
            IdPopis = CType(results(3),Integer)
            ' Slot 4 is Greska.
            Greska = CType(results(4),String)
            ' Slot 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsPopis and dsPopListi are ByVal, so they go out and never come back. dsPop is ByRef, so
        ''' it is sent as it stands and then replaced. Three values return: dsPop, dsPopRez and
        ''' Greska.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/VnesiPopisVoCenST", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VnesiPopisVoCenST(ByVal cnString As String, ByVal sDatum As Date, ByVal sOrgEd As String, ByRef dsPop As System.Data.DataSet, ByVal dsPopis As System.Data.DataSet, ByVal dsPopListi As System.Data.DataSet, ByRef dsPopRez As System.Data.DataSet, ByRef Greska As String) As Boolean
            ' Eight entries are sent. The reply has no slots for the two ByVal DataSets:
            ' results(1) is dsPop, results(2) is dsPopRez and results(3) is Greska. Adding a ByRef
            ' parameter in the middle shifts every later index.
            Dim results() As Object = Me.Invoke("VnesiPopisVoCenST", New Object() {cnString, sDatum, sOrgEd, dsPop, dsPopis, dsPopListi, dsPopRez, Greska})
            ' dsPop is at request slot 3 but reply slot 1.
            dsPop = CType(results(1),System.Data.DataSet)
            ' dsPopRez moves from request slot 6 to reply slot 2.
            dsPopRez = CType(results(2),System.Data.DataSet)
            ' Greska moves from request slot 7 to reply slot 3.
            Greska = CType(results(3),String)
            ' Read last, once all three outputs are set.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form. All eight inputs go out as given, including dsPop, dsPopRez and
        ''' Greska. Their new values arrive only through EndVnesiPopisVoCenST.
        ''' </summary>
        Public Function BeginVnesiPopisVoCenST(ByVal cnString As String, ByVal sDatum As Date, ByVal sOrgEd As String, ByVal dsPop As System.Data.DataSet, ByVal dsPopis As System.Data.DataSet, ByVal dsPopListi As System.Data.DataSet, ByVal dsPopRez As System.Data.DataSet, ByVal Greska As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' sDatum is a Date value and is boxed; the five DataSets go in by reference.
            Return Me.BeginInvoke("VnesiPopisVoCenST", New Object() {cnString, sDatum, sOrgEd, dsPop, dsPopis, dsPopListi, dsPopRez, Greska}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Same index layout as the synchronous form: 1 is dsPop, 2 is dsPopRez, 3 is Greska.
        ''' </summary>
        Public Function EndVnesiPopisVoCenST(ByVal asyncResult As System.IAsyncResult, ByRef dsPop As System.Data.DataSet, ByRef dsPopRez As System.Data.DataSet, ByRef Greska As String) As Boolean
            ' Takes the handle from BeginVnesiPopisVoCenST and waits if the reply has not yet
            ' arrived.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' dsPop is reassigned first.
            dsPop = CType(results(1),System.Data.DataSet)
            ' dsPopRez is reassigned next.
            dsPopRez = CType(results(2),System.Data.DataSet)
            ' Greska is reassigned last of the outputs.
            Greska = CType(results(3),String)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Takes the inputs of VnesiPopisVoCenST plus a ByRef IDPopis, which is sent and then
        ''' overwritten. It has its own action name, so the two are separate operations, not
        ''' aliases.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/VnesiPopisVoCen", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VnesiPopisVoCen(ByVal cnString As String, ByVal sDatum As Date, ByVal sOrgEd As String, ByRef dsPop As System.Data.DataSet, ByVal dsPopis As System.Data.DataSet, ByVal dsPopListi As System.Data.DataSet, ByRef dsPopRez As System.Data.DataSet, ByRef IDPopis As Integer, ByRef Greska As String) As Boolean
            ' Nine entries go out and four come back. Because IDPopis sits before Greska, Greska
            ' moves to results(4): 1 is dsPop, 2 is dsPopRez, 3 is IDPopis, 4 is Greska.
            Dim results() As Object = Me.Invoke("VnesiPopisVoCen", New Object() {cnString, sDatum, sOrgEd, dsPop, dsPopis, dsPopListi, dsPopRez, IDPopis, Greska})
            ' dsPop moves from request slot 3 to reply slot 1.
            dsPop = CType(results(1),System.Data.DataSet)
            ' dsPopRez moves from request slot 6 to reply slot 2.
            dsPopRez = CType(results(2),System.Data.DataSet)
            ' IDPopis moves from request slot 7 to reply slot 3; a Nothing gives 0.
            IDPopis = CType(results(3),Integer)
            ' Greska moves from request slot 8 to reply slot 4.
            Greska = CType(results(4),String)
            ' The Boolean is read after all four outputs.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form. IDPopis and the other ByRef values are sent as given; the reply
        ''' reaches the caller only through EndVnesiPopisVoCen.
        ''' </summary>
        Public Function BeginVnesiPopisVoCen(ByVal cnString As String, ByVal sDatum As Date, ByVal sOrgEd As String, ByVal dsPop As System.Data.DataSet, ByVal dsPopis As System.Data.DataSet, ByVal dsPopListi As System.Data.DataSet, ByVal dsPopRez As System.Data.DataSet, ByVal IDPopis As Integer, ByVal Greska As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' IDPopis is boxed as an Integer; its current value is what the server receives.
            Return Me.BeginInvoke("VnesiPopisVoCen", New Object() {cnString, sDatum, sOrgEd, dsPop, dsPopis, dsPopListi, dsPopRez, IDPopis, Greska}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Index layout matches VnesiPopisVoCen: 1 is dsPop, 2 is dsPopRez, 3 is IDPopis, 4 is
        ''' Greska.
        ''' </summary>
        Public Function EndVnesiPopisVoCen(ByVal asyncResult As System.IAsyncResult, ByRef dsPop As System.Data.DataSet, ByRef dsPopRez As System.Data.DataSet, ByRef IDPopis As Integer, ByRef Greska As String) As Boolean
            ' Pass the handle from BeginVnesiPopisVoCen; a handle from BeginVnesiPopisVoCenST
            ' would give a reply with one slot fewer.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' dsPop from slot 1.
            dsPop = CType(results(1),System.Data.DataSet)
            ' dsPopRez from slot 2.
            dsPopRez = CType(results(2),System.Data.DataSet)
            ' IDPopis from slot 3.
            IDPopis = CType(results(3),Integer)
            ' Greska from slot 4.
            Greska = CType(results(4),String)
            ' Boolean from slot 0.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Only cnString is a pure input. ImePret and Greska are ByRef: they are sent with their
        ''' current values and replaced by results(1) and results(2).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/DajImePret", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DajImePret(ByVal cnString As String, ByRef ImePret As String, ByRef Greska As String) As Boolean
            ' Request slots: cnString 0, ImePret 1, Greska 2. Both ByRef Strings keep their
            ' positions in the reply because cnString drops out and the Boolean fills slot 0.
            Dim results() As Object = Me.Invoke("DajImePret", New Object() {cnString, ImePret, Greska})
            ' ImePret becomes Nothing if its reply slot holds Nothing.
            ImePret = CType(results(1),String)
            ' Greska is read after ImePret.
            Greska = CType(results(2),String)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of DajImePret; ImePret and Greska are only sent here.
        ''' </summary>
        Public Function BeginDajImePret(ByVal cnString As String, ByVal ImePret As String, ByVal Greska As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Three Strings are packed in signature order.
            Return Me.BeginInvoke("DajImePret", New Object() {cnString, ImePret, Greska}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginDajImePret and writes ImePret and Greska.
        ''' </summary>
        Public Function EndDajImePret(ByVal asyncResult As System.IAsyncResult, ByRef ImePret As String, ByRef Greska As String) As Boolean
            ' Waits if the call is still in progress.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is ImePret.
            ImePret = CType(results(1),String)
            ' Index 2 is Greska.
            Greska = CType(results(2),String)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsArt is replaced by results(1). ImeBaza and Oznaka are adjacent Strings, so the caller
        ''' must keep their order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiArtSkr", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiArtSkr(ByRef dsArt As System.Data.DataSet, ByVal ImeBaza As String, ByVal Oznaka As String) As Boolean
            ' Request slots: dsArt 0, ImeBaza 1, Oznaka 2. Reply slots: Boolean 0, dsArt 1.
            Dim results() As Object = Me.Invoke("ZemiArtSkr", New Object() {dsArt, ImeBaza, Oznaka})
            ' dsArt is reassigned from slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiArtSkr; dsArt is only sent here.
        ''' </summary>
        Public Function BeginZemiArtSkr(ByVal dsArt As System.Data.DataSet, ByVal ImeBaza As String, ByVal Oznaka As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Array order matches ZemiArtSkr.
            Return Me.BeginInvoke("ZemiArtSkr", New Object() {dsArt, ImeBaza, Oznaka}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiArtSkr and replaces dsArt.
        ''' </summary>
        Public Function EndZemiArtSkr(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Rethrows any fault from the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Sifra_Pat comes first, then the ByRef dsAP (returned at results(1)), then ImeBaza.
        ''' ZemiAsortProd has an identical signature but is a different operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiAsortProd5", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiAsortProd5(ByVal Sifra_Pat As String, ByRef dsAP As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsAP 1, ImeBaza 2. The string "ZemiAsortProd5" selects
            ' this operation; the digit is part of the name.
            Dim results() As Object = Me.Invoke("ZemiAsortProd5", New Object() {Sifra_Pat, dsAP, ImeBaza})
            ' dsAP is replaced by the reply object.
            dsAP = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiAsortProd5.
        ''' </summary>
        Public Function BeginZemiAsortProd5(ByVal Sifra_Pat As String, ByVal dsAP As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sifra_Pat, dsAP and ImeBaza go out in signature order.
            Return Me.BeginInvoke("ZemiAsortProd5", New Object() {Sifra_Pat, dsAP, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiAsortProd5.
        ''' </summary>
        Public Function EndZemiAsortProd5(ByVal asyncResult As System.IAsyncResult, ByRef dsAP As System.Data.DataSet) As Boolean
            ' Waits if the reply is still pending.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsAP.
            dsAP = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Takes no arguments and returns a String rather than the Boolean most operations return,
        ''' so results(0) is the whole answer. No ImeBaza is needed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/Proba", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Proba() As String
            ' New Object(-1) {} is a zero-length array: VB array bounds are upper bounds, so -1
            ' gives no elements.
            Dim results() As Object = Me.Invoke("Proba", New Object(-1) {})
            ' If the slot holds Nothing, CType to String returns Nothing, so callers should allow
            ' for that.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of Proba, again with a zero-length argument array.
        ''' </summary>
        Public Function BeginProba(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' With no inputs, only the callback and state object vary between calls.
            Return Me.BeginInvoke("Proba", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns results(0) as String; there are no ByRef outputs to fill.
        ''' </summary>
        Public Function EndProba(ByVal asyncResult As System.IAsyncResult) As String
            ' Pass the handle from BeginProba.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The reply has a single slot, the String result.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Seven inputs, with dsKomint second and returned at results(1). KlkDena is the only
        ''' Integer, and Sifra_Grad comes before Sifra_Reg.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiKomint", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiKomint(ByVal Sifra_Pat As String, ByRef dsKomint As System.Data.DataSet, ByVal KlkDena As Integer, ByVal SoPodelbi As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsKomint 1, KlkDena 2, SoPodelbi 3, Sifra_Grad 4,
            ' Sifra_Reg 5, ImeBaza 6. Only dsKomint comes back.
            Dim results() As Object = Me.Invoke("ZemiKomint", New Object() {Sifra_Pat, dsKomint, KlkDena, SoPodelbi, Sifra_Grad, Sifra_Reg, ImeBaza})
            ' dsKomint is replaced, or set to Nothing if the reply slot is empty.
            dsKomint = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiKomint; KlkDena is boxed as an Integer.
        ''' </summary>
        Public Function BeginZemiKomint(ByVal Sifra_Pat As String, ByVal dsKomint As System.Data.DataSet, ByVal KlkDena As Integer, ByVal SoPodelbi As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Seven inputs are packed in the same order as the synchronous call.
            Return Me.BeginInvoke("ZemiKomint", New Object() {Sifra_Pat, dsKomint, KlkDena, SoPodelbi, Sifra_Grad, Sifra_Reg, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiKomint and replaces dsKomint.
        ''' </summary>
        Public Function EndZemiKomint(ByVal asyncResult As System.IAsyncResult, ByRef dsKomint As System.Data.DataSet) As Boolean
            ' Blocks until the reply is in, if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsKomint.
            dsKomint = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ZemiKomint's parameters with ParamPlus and ParamPlus2 added at the end. Both are
        ''' positional Strings, so swapping them compiles unnoticed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiKomintPoKomPat", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiKomintPoKomPat(ByVal Sifra_Pat As String, ByRef dsKomint As System.Data.DataSet, ByVal KlkDena As Integer, ByVal SoPodelbi As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String, ByVal ParamPlus As String, ByVal ParamPlus2 As String) As Boolean
            ' Nine request slots; ParamPlus and ParamPlus2 are slots 7 and 8. The reply still has
            ' only the Boolean and dsKomint.
            Dim results() As Object = Me.Invoke("ZemiKomintPoKomPat", New Object() {Sifra_Pat, dsKomint, KlkDena, SoPodelbi, Sifra_Grad, Sifra_Reg, ImeBaza, ParamPlus, ParamPlus2})
            ' dsKomint comes back at slot 1 despite the extra inputs.
            dsKomint = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiKomintPoKomPat.
        ''' </summary>
        Public Function BeginZemiKomintPoKomPat(ByVal Sifra_Pat As String, ByVal dsKomint As System.Data.DataSet, ByVal KlkDena As Integer, ByVal SoPodelbi As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String, ByVal ParamPlus As String, ByVal ParamPlus2 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' ParamPlus and ParamPlus2 stay last, before callback and state.
            Return Me.BeginInvoke("ZemiKomintPoKomPat", New Object() {Sifra_Pat, dsKomint, KlkDena, SoPodelbi, Sifra_Grad, Sifra_Reg, ImeBaza, ParamPlus, ParamPlus2}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiKomintPoKomPat.
        ''' </summary>
        Public Function EndZemiKomintPoKomPat(ByVal asyncResult As System.IAsyncResult, ByRef dsKomint As System.Data.DataSet) As Boolean
            ' Waits and rethrows a fault if one occurred.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsKomint.
            dsKomint = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsBanki is replaced by results(1); ImeBaza is the only input.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiBanki", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiBanki(ByRef dsBanki As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsBanki 0, ImeBaza 1.
            Dim results() As Object = Me.Invoke("ZemiBanki", New Object() {dsBanki, ImeBaza})
            ' dsBanki is replaced from slot 1.
            dsBanki = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiBanki.
        ''' </summary>
        Public Function BeginZemiBanki(ByVal dsBanki As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' dsBanki is held by reference in the array.
            Return Me.BeginInvoke("ZemiBanki", New Object() {dsBanki, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiBanki.
        ''' </summary>
        Public Function EndZemiBanki(ByVal asyncResult As System.IAsyncResult, ByRef dsBanki As System.Data.DataSet) As Boolean
            ' Blocks if the reply is not yet in.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsBanki.
            dsBanki = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsProdMest comes back at results(1). Sifra_Grad comes before Sifra_Reg, as in
        ''' ZemiKomint.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiProdMest", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiProdMest(ByVal Sifra_Pat As String, ByRef dsProdMest As System.Data.DataSet, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsProdMest 1, Sifra_Grad 2, Sifra_Reg 3, ImeBaza 4.
            Dim results() As Object = Me.Invoke("ZemiProdMest", New Object() {Sifra_Pat, dsProdMest, Sifra_Grad, Sifra_Reg, ImeBaza})
            ' dsProdMest is replaced, or becomes Nothing on an empty slot.
            dsProdMest = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiProdMest.
        ''' </summary>
        Public Function BeginZemiProdMest(ByVal Sifra_Pat As String, ByVal dsProdMest As System.Data.DataSet, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sifra_Grad precedes Sifra_Reg here as in the synchronous call.
            Return Me.BeginInvoke("ZemiProdMest", New Object() {Sifra_Pat, dsProdMest, Sifra_Grad, Sifra_Reg, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiProdMest.
        ''' </summary>
        Public Function EndZemiProdMest(ByVal asyncResult As System.IAsyncResult, ByRef dsProdMest As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsProdMest.
            dsProdMest = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Rbr_Lista and KlkDena are adjacent Integers, so swapping them compiles. dsLista comes
        ''' back at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiKatListi", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiKatListi(ByRef dsLista As System.Data.DataSet, ByVal Rbr_Lista As Integer, ByVal KlkDena As Integer, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsLista 0, Rbr_Lista 1, KlkDena 2, ImeBaza 3. Reply: Boolean 0,
            ' dsLista 1.
            Dim results() As Object = Me.Invoke("ZemiKatListi", New Object() {dsLista, Rbr_Lista, KlkDena, ImeBaza})
            ' dsLista is reassigned from slot 1.
            dsLista = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiKatListi; both Integers are boxed into the array.
        ''' </summary>
        Public Function BeginZemiKatListi(ByVal dsLista As System.Data.DataSet, ByVal Rbr_Lista As Integer, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Rbr_Lista goes before KlkDena, as in the synchronous call.
            Return Me.BeginInvoke("ZemiKatListi", New Object() {dsLista, Rbr_Lista, KlkDena, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiKatListi.
        ''' </summary>
        Public Function EndZemiKatListi(ByVal asyncResult As System.IAsyncResult, ByRef dsLista As System.Data.DataSet) As Boolean
            ' Blocks until the reply arrives.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsLista.
            dsLista = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiKatListi, including the two adjacent Integers, but a separate
        ''' operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiKatAsortListi", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiKatAsortListi(ByRef dsLista As System.Data.DataSet, ByVal Rbr_Lista As Integer, ByVal KlkDena As Integer, ByVal ImeBaza As String) As Boolean
            ' Same request layout as ZemiKatListi; the string "ZemiKatAsortListi" picks this
            ' operation.
            Dim results() As Object = Me.Invoke("ZemiKatAsortListi", New Object() {dsLista, Rbr_Lista, KlkDena, ImeBaza})
            ' dsLista is reassigned from slot 1.
            dsLista = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiKatAsortListi.
        ''' </summary>
        Public Function BeginZemiKatAsortListi(ByVal dsLista As System.Data.DataSet, ByVal Rbr_Lista As Integer, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Rbr_Lista and KlkDena are boxed in signature order.
            Return Me.BeginInvoke("ZemiKatAsortListi", New Object() {dsLista, Rbr_Lista, KlkDena, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiKatAsortListi; a handle from BeginZemiKatListi has the same layout
        ''' but a different operation's reply.
        ''' </summary>
        Public Function EndZemiKatAsortListi(ByVal asyncResult As System.IAsyncResult, ByRef dsLista As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsLista.
            dsLista = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiKomint, with the output still named dsKomint; only the action name
        ''' selects this operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiObjekti", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiObjekti(ByVal Sifra_Pat As String, ByRef dsKomint As System.Data.DataSet, ByVal KlkDena As Integer, ByVal SoPodelbi As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String) As Boolean
            ' Seven-slot request in ZemiKomint's order; only the string "ZemiObjekti" differs.
            Dim results() As Object = Me.Invoke("ZemiObjekti", New Object() {Sifra_Pat, dsKomint, KlkDena, SoPodelbi, Sifra_Grad, Sifra_Reg, ImeBaza})
            ' dsKomint comes back at slot 1.
            dsKomint = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiObjekti.
        ''' </summary>
        Public Function BeginZemiObjekti(ByVal Sifra_Pat As String, ByVal dsKomint As System.Data.DataSet, ByVal KlkDena As Integer, ByVal SoPodelbi As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in the same order as ZemiObjekti.
            Return Me.BeginInvoke("ZemiObjekti", New Object() {Sifra_Pat, dsKomint, KlkDena, SoPodelbi, Sifra_Grad, Sifra_Reg, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiObjekti.
        ''' </summary>
        Public Function EndZemiObjekti(ByVal asyncResult As System.IAsyncResult, ByRef dsKomint As System.Data.DataSet) As Boolean
            ' Blocks until done, rethrowing any fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsKomint.
            dsKomint = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiKomintPoKomPat, ending with ParamPlus and ParamPlus2.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiObjektiPoKomPat", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiObjektiPoKomPat(ByVal Sifra_Pat As String, ByRef dsKomint As System.Data.DataSet, ByVal KlkDena As Integer, ByVal SoPodelbi As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String, ByVal ParamPlus As String, ByVal ParamPlus2 As String) As Boolean
            ' Nine-slot request ending with ParamPlus and ParamPlus2, as in ZemiKomintPoKomPat.
            Dim results() As Object = Me.Invoke("ZemiObjektiPoKomPat", New Object() {Sifra_Pat, dsKomint, KlkDena, SoPodelbi, Sifra_Grad, Sifra_Reg, ImeBaza, ParamPlus, ParamPlus2})
            ' dsKomint is replaced from slot 1.
            dsKomint = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiObjektiPoKomPat.
        ''' </summary>
        Public Function BeginZemiObjektiPoKomPat(ByVal Sifra_Pat As String, ByVal dsKomint As System.Data.DataSet, ByVal KlkDena As Integer, ByVal SoPodelbi As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String, ByVal ParamPlus As String, ByVal ParamPlus2 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Nine inputs in signature order.
            Return Me.BeginInvoke("ZemiObjektiPoKomPat", New Object() {Sifra_Pat, dsKomint, KlkDena, SoPodelbi, Sifra_Grad, Sifra_Reg, ImeBaza, ParamPlus, ParamPlus2}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiObjektiPoKomPat.
        ''' </summary>
        Public Function EndZemiObjektiPoKomPat(ByVal asyncResult As System.IAsyncResult, ByRef dsKomint As System.Data.DataSet) As Boolean
            ' Waits if the call is still running.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsKomint.
            dsKomint = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' SamoSoOznaka is the last input and is a String. dsArt returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiArtikliSoOznaka", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiArtikliSoOznaka(ByVal Sifra_Pat As String, ByRef dsArt As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal SamoSoOznaka As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsArt 1, KlkDena 2, ImeBaza 3, SamoSoOznaka 4.
            Dim results() As Object = Me.Invoke("ZemiArtikliSoOznaka", New Object() {Sifra_Pat, dsArt, KlkDena, ImeBaza, SamoSoOznaka})
            ' dsArt is replaced from slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiArtikliSoOznaka.
        ''' </summary>
        Public Function BeginZemiArtikliSoOznaka(ByVal Sifra_Pat As String, ByVal dsArt As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal SamoSoOznaka As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' SamoSoOznaka stays last among the inputs.
            Return Me.BeginInvoke("ZemiArtikliSoOznaka", New Object() {Sifra_Pat, dsArt, KlkDena, ImeBaza, SamoSoOznaka}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiArtikliSoOznaka.
        ''' </summary>
        Public Function EndZemiArtikliSoOznaka(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Blocks if the reply is pending.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Sifra_Dob and ProvDozvArt are trailing Strings. The signature matches
        ''' ZemiArtikliZaDobav. dsArt returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiArtikliINovi", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiArtikliINovi(ByVal Sifra_Pat As String, ByRef dsArt As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal Sifra_Dob As String, ByVal ProvDozvArt As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsArt 1, KlkDena 2, ImeBaza 3, Sifra_Dob 4, ProvDozvArt
            ' 5.
            Dim results() As Object = Me.Invoke("ZemiArtikliINovi", New Object() {Sifra_Pat, dsArt, KlkDena, ImeBaza, Sifra_Dob, ProvDozvArt})
            ' dsArt comes back at slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiArtikliINovi.
        ''' </summary>
        Public Function BeginZemiArtikliINovi(ByVal Sifra_Pat As String, ByVal dsArt As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal Sifra_Dob As String, ByVal ProvDozvArt As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sifra_Dob and ProvDozvArt are adjacent Strings and stay in this order.
            Return Me.BeginInvoke("ZemiArtikliINovi", New Object() {Sifra_Pat, dsArt, KlkDena, ImeBaza, Sifra_Dob, ProvDozvArt}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiArtikliINovi.
        ''' </summary>
        Public Function EndZemiArtikliINovi(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Waits until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Four parameters. dsArt is second and comes back at results(1); KlkDena is the only
        ''' Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiArtikli", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiArtikli(ByVal Sifra_Pat As String, ByRef dsArt As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsArt 1, KlkDena 2, ImeBaza 3. Reply: Boolean 0, dsArt
            ' 1.
            Dim results() As Object = Me.Invoke("ZemiArtikli", New Object() {Sifra_Pat, dsArt, KlkDena, ImeBaza})
            ' dsArt is replaced, or becomes Nothing on an empty slot.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiArtikli.
        ''' </summary>
        Public Function BeginZemiArtikli(ByVal Sifra_Pat As String, ByVal dsArt As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' KlkDena is boxed as an Integer.
            Return Me.BeginInvoke("ZemiArtikli", New Object() {Sifra_Pat, dsArt, KlkDena, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiArtikli.
        ''' </summary>
        Public Function EndZemiArtikli(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Blocks if necessary.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiArtikli; dsArt returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiArtikliCelAsort", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiArtikliCelAsort(ByVal Sifra_Pat As String, ByRef dsArt As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String) As Boolean
            ' Same four-slot request as ZemiArtikli; the string "ZemiArtikliCelAsort" selects this
            ' operation.
            Dim results() As Object = Me.Invoke("ZemiArtikliCelAsort", New Object() {Sifra_Pat, dsArt, KlkDena, ImeBaza})
            ' dsArt comes from slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiArtikliCelAsort.
        ''' </summary>
        Public Function BeginZemiArtikliCelAsort(ByVal Sifra_Pat As String, ByVal dsArt As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiArtikliCelAsort", New Object() {Sifra_Pat, dsArt, KlkDena, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiArtikliCelAsort.
        ''' </summary>
        Public Function EndZemiArtikliCelAsort(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Waits and rethrows a fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiArtikliINovi; dsArt returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiArtikliZaDobav", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiArtikliZaDobav(ByVal Sifra_Pat As String, ByRef dsArt As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal Sifra_Dob As String, ByVal ProvDozvArt As String) As Boolean
            ' Six-slot request in ZemiArtikliINovi's order; only the action name differs.
            Dim results() As Object = Me.Invoke("ZemiArtikliZaDobav", New Object() {Sifra_Pat, dsArt, KlkDena, ImeBaza, Sifra_Dob, ProvDozvArt})
            ' dsArt is replaced from slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiArtikliZaDobav.
        ''' </summary>
        Public Function BeginZemiArtikliZaDobav(ByVal Sifra_Pat As String, ByVal dsArt As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal Sifra_Dob As String, ByVal ProvDozvArt As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sifra_Dob then ProvDozvArt, as in the synchronous call.
            Return Me.BeginInvoke("ZemiArtikliZaDobav", New Object() {Sifra_Pat, dsArt, KlkDena, ImeBaza, Sifra_Dob, ProvDozvArt}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiArtikliZaDobav.
        ''' </summary>
        Public Function EndZemiArtikliZaDobav(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Blocks until the reply is in.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' There is no KlkDena here. dsArt is sent and returned at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiZalihi", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiZalihi(ByVal Sifra_Pat As String, ByRef dsArt As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsArt 1, ImeBaza 2.
            Dim results() As Object = Me.Invoke("ZemiZalihi", New Object() {Sifra_Pat, dsArt, ImeBaza})
            ' dsArt is reassigned from slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiZalihi.
        ''' </summary>
        Public Function BeginZemiZalihi(ByVal Sifra_Pat As String, ByVal dsArt As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Three inputs in signature order.
            Return Me.BeginInvoke("ZemiZalihi", New Object() {Sifra_Pat, dsArt, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiZalihi.
        ''' </summary>
        Public Function EndZemiZalihi(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsDobivArt is an input only. dsArt is third in the signature but is the only ByRef
        ''' output, so it comes back at results(1): ByVal parameters take no slot in the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiMomentZalihi", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiMomentZalihi(ByVal Sifra_Pat As String, ByVal dsDobivArt As System.Data.DataSet, ByRef dsArt As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Four entries go out, including dsArt's current contents; only dsArt returns.
            Dim results() As Object = Me.Invoke("ZemiMomentZalihi", New Object() {Sifra_Pat, dsDobivArt, dsArt, ImeBaza})
            ' dsArt sits at request slot 2 but reply slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiMomentZalihi; both DataSets are only sent here.
        ''' </summary>
        Public Function BeginZemiMomentZalihi(ByVal Sifra_Pat As String, ByVal dsDobivArt As System.Data.DataSet, ByVal dsArt As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' dsDobivArt precedes dsArt; both are the same type, so swapping them would compile.
            Return Me.BeginInvoke("ZemiMomentZalihi", New Object() {Sifra_Pat, dsDobivArt, dsArt, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiMomentZalihi.
        ''' </summary>
        Public Function EndZemiMomentZalihi(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' BrOtvFakturi is a ByRef Integer: it is sent with its current value and replaced by
        ''' results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ProvOtvFakturi", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProvOtvFakturi(ByVal SifKup As String, ByVal ImeBaza As String, ByRef BrOtvFakturi As Integer) As Boolean
            ' Request slots: SifKup 0, ImeBaza 1, BrOtvFakturi 2. Reply: Boolean 0, BrOtvFakturi
            ' 1.
            Dim results() As Object = Me.Invoke("ProvOtvFakturi", New Object() {SifKup, ImeBaza, BrOtvFakturi})
            ' If the slot holds Nothing, BrOtvFakturi becomes 0, the same as a real zero.
            BrOtvFakturi = CType(results(1),Integer)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ProvOtvFakturi; BrOtvFakturi is boxed at the time of the call.
        ''' </summary>
        Public Function BeginProvOtvFakturi(ByVal SifKup As String, ByVal ImeBaza As String, ByVal BrOtvFakturi As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' SifKup and ImeBaza are adjacent Strings in signature order.
            Return Me.BeginInvoke("ProvOtvFakturi", New Object() {SifKup, ImeBaza, BrOtvFakturi}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginProvOtvFakturi and writes BrOtvFakturi.
        ''' </summary>
        Public Function EndProvOtvFakturi(ByVal asyncResult As System.IAsyncResult, ByRef BrOtvFakturi As Integer) As Boolean
            ' Waits if the call is still running.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is BrOtvFakturi.
            BrOtvFakturi = CType(results(1),Integer)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsDobivArt only goes out, and dsArt returns at results(1). KojaCena is the only Integer
        ''' and sits between dsArt and SifKup.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiMomentZalihi_Cena", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiMomentZalihi_Cena(ByVal Sifra_Pat As String, ByVal dsDobivArt As System.Data.DataSet, ByRef dsArt As System.Data.DataSet, ByVal KojaCena As Integer, ByVal SifKup As String, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsDobivArt 1, dsArt 2, KojaCena 3, SifKup 4, ImeBaza 5.
            ' Reply: Boolean 0, dsArt 1.
            Dim results() As Object = Me.Invoke("ZemiMomentZalihi_Cena", New Object() {Sifra_Pat, dsDobivArt, dsArt, KojaCena, SifKup, ImeBaza})
            ' dsArt moves from request slot 2 to reply slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiMomentZalihi_Cena.
        ''' </summary>
        Public Function BeginZemiMomentZalihi_Cena(ByVal Sifra_Pat As String, ByVal dsDobivArt As System.Data.DataSet, ByVal dsArt As System.Data.DataSet, ByVal KojaCena As Integer, ByVal SifKup As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' KojaCena is boxed as an Integer in slot 3.
            Return Me.BeginInvoke("ZemiMomentZalihi_Cena", New Object() {Sifra_Pat, dsDobivArt, dsArt, KojaCena, SifKup, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiMomentZalihi_Cena.
        ''' </summary>
        Public Function EndZemiMomentZalihi_Cena(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ZemiMomentZalihi_Cena with SifObj inserted before ImeBaza. SifKup and SifObj are
        ''' adjacent Strings, so a swap goes unnoticed by the compiler.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiMomentZalihi_CenaObj", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiMomentZalihi_CenaObj(ByVal Sifra_Pat As String, ByVal dsDobivArt As System.Data.DataSet, ByRef dsArt As System.Data.DataSet, ByVal KojaCena As Integer, ByVal SifKup As String, ByVal SifObj As String, ByVal ImeBaza As String) As Boolean
            ' Seven request slots, with SifObj at 5 and ImeBaza at 6; the reply still has only the
            ' Boolean and dsArt.
            Dim results() As Object = Me.Invoke("ZemiMomentZalihi_CenaObj", New Object() {Sifra_Pat, dsDobivArt, dsArt, KojaCena, SifKup, SifObj, ImeBaza})
            ' dsArt comes from slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiMomentZalihi_CenaObj.
        ''' </summary>
        Public Function BeginZemiMomentZalihi_CenaObj(ByVal Sifra_Pat As String, ByVal dsDobivArt As System.Data.DataSet, ByVal dsArt As System.Data.DataSet, ByVal KojaCena As Integer, ByVal SifKup As String, ByVal SifObj As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' SifKup precedes SifObj, as in the synchronous call.
            Return Me.BeginInvoke("ZemiMomentZalihi_CenaObj", New Object() {Sifra_Pat, dsDobivArt, dsArt, KojaCena, SifKup, SifObj, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiMomentZalihi_CenaObj.
        ''' </summary>
        Public Function EndZemiMomentZalihi_CenaObj(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same as ZemiMomentZalihi_Cena but with no ImeBaza. dsArt returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/QWE_ZemiMomentZalihi_Cena", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QWE_ZemiMomentZalihi_Cena(ByVal Sifra_Pat As String, ByVal dsDobivArt As System.Data.DataSet, ByRef dsArt As System.Data.DataSet, ByVal KojaCena As Integer, ByVal SifKup As String) As Boolean
            ' Five request slots; with ImeBaza absent, SifKup is last.
            Dim results() As Object = Me.Invoke("QWE_ZemiMomentZalihi_Cena", New Object() {Sifra_Pat, dsDobivArt, dsArt, KojaCena, SifKup})
            ' dsArt comes from slot 1.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of QWE_ZemiMomentZalihi_Cena; the action string keeps the prefix
        ''' exactly.
        ''' </summary>
        Public Function BeginQWE_ZemiMomentZalihi_Cena(ByVal Sifra_Pat As String, ByVal dsDobivArt As System.Data.DataSet, ByVal dsArt As System.Data.DataSet, ByVal KojaCena As Integer, ByVal SifKup As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Five inputs in signature order.
            Return Me.BeginInvoke("QWE_ZemiMomentZalihi_Cena", New Object() {Sifra_Pat, dsDobivArt, dsArt, KojaCena, SifKup}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginQWE_ZemiMomentZalihi_Cena.
        ''' </summary>
        Public Function EndQWE_ZemiMomentZalihi_Cena(ByVal asyncResult As System.IAsyncResult, ByRef dsArt As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsArt.
            dsArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsBrDok is second in the signature and comes back at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiBrDok", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiBrDok(ByVal Sifra_Pat As String, ByRef dsBrDok As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsBrDok 1, ImeBaza 2.
            Dim results() As Object = Me.Invoke("ZemiBrDok", New Object() {Sifra_Pat, dsBrDok, ImeBaza})
            ' dsBrDok is replaced, or becomes Nothing on an empty slot.
            dsBrDok = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiBrDok.
        ''' </summary>
        Public Function BeginZemiBrDok(ByVal Sifra_Pat As String, ByVal dsBrDok As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiBrDok", New Object() {Sifra_Pat, dsBrDok, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiBrDok.
        ''' </summary>
        Public Function EndZemiBrDok(ByVal asyncResult As System.IAsyncResult, ByRef dsBrDok As System.Data.DataSet) As Boolean
            ' Waits if the reply is pending.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsBrDok.
            dsBrDok = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Ured_broj is an Integer between Sifra_Pat and dsBrDok. The output is still at
        ''' results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiBrDokZaUred", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiBrDokZaUred(ByVal Sifra_Pat As String, ByVal Ured_broj As Integer, ByRef dsBrDok As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Pat 0, Ured_broj 1, dsBrDok 2, ImeBaza 3. dsBrDok moves from 2
            ' to reply slot 1.
            Dim results() As Object = Me.Invoke("ZemiBrDokZaUred", New Object() {Sifra_Pat, Ured_broj, dsBrDok, ImeBaza})
            ' dsBrDok is reassigned from slot 1.
            dsBrDok = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiBrDokZaUred; Ured_broj is boxed as an Integer.
        ''' </summary>
        Public Function BeginZemiBrDokZaUred(ByVal Sifra_Pat As String, ByVal Ured_broj As Integer, ByVal dsBrDok As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Array order matches ZemiBrDokZaUred.
            Return Me.BeginInvoke("ZemiBrDokZaUred", New Object() {Sifra_Pat, Ured_broj, dsBrDok, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiBrDokZaUred.
        ''' </summary>
        Public Function EndZemiBrDokZaUred(ByVal asyncResult As System.IAsyncResult, ByRef dsBrDok As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsBrDok.
            dsBrDok = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' The only parameter is TekDatum, and it is sent because it is ByRef. Date is a value
        ''' type, so some value always goes out even if the caller never set one. No ImeBaza is
        ''' passed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiTekDatum", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiTekDatum(ByRef TekDatum As Date) As Boolean
            ' A one-slot request; TekDatum is boxed, so the value sent is fixed at this point.
            Dim results() As Object = Me.Invoke("ZemiTekDatum", New Object() {TekDatum})
            ' A Nothing in slot 1 gives Date's default value.
            TekDatum = CType(results(1),Date)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form. TekDatum goes out as given; the reply comes only through
        ''' EndZemiTekDatum at index 1.
        ''' </summary>
        Public Function BeginZemiTekDatum(ByVal TekDatum As Date, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' TekDatum is boxed into a one-element array.
            Return Me.BeginInvoke("ZemiTekDatum", New Object() {TekDatum}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiTekDatum and writes the reply into TekDatum.
        ''' </summary>
        Public Function EndZemiTekDatum(ByVal asyncResult As System.IAsyncResult, ByRef TekDatum As Date) As Boolean
            ' Waits if needed, rethrowing any fault.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Slot 1 is TekDatum.
            TekDatum = CType(results(1),Date)
            ' Slot 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsBarKod is first and is returned at results(1). KlkDena is an Integer and ImeBaza comes
        ''' last.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiBarKodovi", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiBarKodovi(ByRef dsBarKod As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsBarKod 0, KlkDena 1, ImeBaza 2.
            Dim results() As Object = Me.Invoke("ZemiBarKodovi", New Object() {dsBarKod, KlkDena, ImeBaza})
            ' dsBarKod is replaced from slot 1.
            dsBarKod = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiBarKodovi.
        ''' </summary>
        Public Function BeginZemiBarKodovi(ByVal dsBarKod As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' KlkDena is boxed as an Integer.
            Return Me.BeginInvoke("ZemiBarKodovi", New Object() {dsBarKod, KlkDena, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiBarKodovi.
        ''' </summary>
        Public Function EndZemiBarKodovi(ByVal asyncResult As System.IAsyncResult, ByRef dsBarKod As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsBarKod.
            dsBarKod = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Adds Sifra_Dob and Sifra_Oe after ImeBaza, both Strings. dsBarKod returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiBarKodovizaDobav", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiBarKodovizaDobav(ByRef dsBarKod As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal Sifra_Dob As String, ByVal Sifra_Oe As String) As Boolean
            ' Five request slots, with Sifra_Dob at 3 and Sifra_Oe at 4; both are Strings, so the
            ' order must hold.
            Dim results() As Object = Me.Invoke("ZemiBarKodovizaDobav", New Object() {dsBarKod, KlkDena, ImeBaza, Sifra_Dob, Sifra_Oe})
            ' dsBarKod comes from slot 1.
            dsBarKod = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiBarKodovizaDobav.
        ''' </summary>
        Public Function BeginZemiBarKodovizaDobav(ByVal dsBarKod As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal Sifra_Dob As String, ByVal Sifra_Oe As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiBarKodovizaDobav", New Object() {dsBarKod, KlkDena, ImeBaza, Sifra_Dob, Sifra_Oe}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiBarKodovizaDobav.
        ''' </summary>
        Public Function EndZemiBarKodovizaDobav(ByVal asyncResult As System.IAsyncResult, ByRef dsBarKod As System.Data.DataSet) As Boolean
            ' Waits if the reply is pending.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsBarKod.
            dsBarKod = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Three ByVal DataSets go out and are not returned. dsRezultat is fourth in the signature
        ''' and comes back at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiDokum", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiDokum(ByVal dsDokumenti As System.Data.DataSet, ByVal dsStav As System.Data.DataSet, ByVal dsStavAmb As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Whatever the caller's dsRezultat holds is also serialised into the request, because
            ' a ByRef parameter travels both ways.
            Dim results() As Object = Me.Invoke("PratiDokum", New Object() {dsDokumenti, dsStav, dsStavAmb, dsRezultat, ImeBaza})
            ' dsRezultat moves from request slot 3 to reply slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiDokum; all four DataSets are only sent here.
        ''' </summary>
        Public Function BeginPratiDokum(ByVal dsDokumenti As System.Data.DataSet, ByVal dsStav As System.Data.DataSet, ByVal dsStavAmb As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' dsDokumenti, dsStav and dsStavAmb are the same type, so their order is the only
            ' thing telling them apart.
            Return Me.BeginInvoke("PratiDokum", New Object() {dsDokumenti, dsStav, dsStavAmb, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiDokum and replaces dsRezultat.
        ''' </summary>
        Public Function EndPratiDokum(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsNarac and dsStav only go out. dsRezultat, third in the signature, returns at
        ''' results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiNarac", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiNarac(ByVal dsNarac As System.Data.DataSet, ByVal dsStav As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsNarac 0, dsStav 1, dsRezultat 2, ImeBaza 3. dsRezultat moves to
            ' reply slot 1.
            Dim results() As Object = Me.Invoke("PratiNarac", New Object() {dsNarac, dsStav, dsRezultat, ImeBaza})
            ' dsRezultat is replaced from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiNarac.
        ''' </summary>
        Public Function BeginPratiNarac(ByVal dsNarac As System.Data.DataSet, ByVal dsStav As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Three DataSets then ImeBaza, in signature order.
            Return Me.BeginInvoke("PratiNarac", New Object() {dsNarac, dsStav, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiNarac.
        ''' </summary>
        Public Function EndPratiNarac(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsUpl only goes out; dsRezultat returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiUplati", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiUplati(ByVal dsUpl As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsUpl 0, dsRezultat 1, ImeBaza 2.
            Dim results() As Object = Me.Invoke("PratiUplati", New Object() {dsUpl, dsRezultat, ImeBaza})
            ' dsRezultat is reassigned from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiUplati.
        ''' </summary>
        Public Function BeginPratiUplati(ByVal dsUpl As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("PratiUplati", New Object() {dsUpl, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiUplati.
        ''' </summary>
        Public Function EndPratiUplati(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as PratiAktivnosti but a separate operation. The digits are part of the
        ''' operation name and must read the same in the attribute, the method name and the Invoke
        ''' string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiAktivnosti220709", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiAktivnosti220709(ByVal dsAkt As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Same three-slot request as PratiAktivnosti; the suffixed string routes it here.
            Dim results() As Object = Me.Invoke("PratiAktivnosti220709", New Object() {dsAkt, dsRezultat, ImeBaza})
            ' dsRezultat comes from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiAktivnosti220709.
        ''' </summary>
        Public Function BeginPratiAktivnosti220709(ByVal dsAkt As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The action string carries the same suffix as the method name.
            Return Me.BeginInvoke("PratiAktivnosti220709", New Object() {dsAkt, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiAktivnosti220709.
        ''' </summary>
        Public Function EndPratiAktivnosti220709(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Waits if the reply is pending.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsAkt only goes out; dsRezultat returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiAktivnosti", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiAktivnosti(ByVal dsAkt As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsAkt 0, dsRezultat 1, ImeBaza 2.
            Dim results() As Object = Me.Invoke("PratiAktivnosti", New Object() {dsAkt, dsRezultat, ImeBaza})
            ' dsRezultat is replaced from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiAktivnosti.
        ''' </summary>
        Public Function BeginPratiAktivnosti(ByVal dsAkt As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("PratiAktivnosti", New Object() {dsAkt, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiAktivnosti.
        ''' </summary>
        Public Function EndPratiAktivnosti(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as PratiAktivnosti, with the input still named dsAkt. dsRezultat returns
        ''' at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiPatTros", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiPatTros(ByVal dsAkt As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Same request layout as PratiAktivnosti, sent under "PratiPatTros".
            Dim results() As Object = Me.Invoke("PratiPatTros", New Object() {dsAkt, dsRezultat, ImeBaza})
            ' dsRezultat is reassigned from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiPatTros.
        ''' </summary>
        Public Function BeginPratiPatTros(ByVal dsAkt As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("PratiPatTros", New Object() {dsAkt, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiPatTros.
        ''' </summary>
        Public Function EndPratiPatTros(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsAkt goes out and dsRezultat returns at results(1). PratiPromeniKupVpj has the same
        ''' signature but is a separate operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiPromeniKup", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiPromeniKup(ByVal dsAkt As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsAkt 0, dsRezultat 1, ImeBaza 2.
            Dim results() As Object = Me.Invoke("PratiPromeniKup", New Object() {dsAkt, dsRezultat, ImeBaza})
            ' dsRezultat comes from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiPromeniKup.
        ''' </summary>
        Public Function BeginPratiPromeniKup(ByVal dsAkt As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("PratiPromeniKup", New Object() {dsAkt, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiPromeniKup.
        ''' </summary>
        Public Function EndPratiPromeniKup(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as PratiPromeniKup; only the action name tells them apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiPromeniKupVpj", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiPromeniKupVpj(ByVal dsAkt As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Same request layout as PratiPromeniKup, sent under "PratiPromeniKupVpj".
            Dim results() As Object = Me.Invoke("PratiPromeniKupVpj", New Object() {dsAkt, dsRezultat, ImeBaza})
            ' dsRezultat is replaced from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiPromeniKupVpj.
        ''' </summary>
        Public Function BeginPratiPromeniKupVpj(ByVal dsAkt As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("PratiPromeniKupVpj", New Object() {dsAkt, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiPromeniKupVpj.
        ''' </summary>
        Public Function EndPratiPromeniKupVpj(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsAkt goes out and dsRezultat returns at results(1). PratiPromeniObjVpj has the same
        ''' signature but is a separate operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiPromeniObj", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiPromeniObj(ByVal dsAkt As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsAkt 0, dsRezultat 1, ImeBaza 2.
            Dim results() As Object = Me.Invoke("PratiPromeniObj", New Object() {dsAkt, dsRezultat, ImeBaza})
            ' dsRezultat comes from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiPromeniObj.
        ''' </summary>
        Public Function BeginPratiPromeniObj(ByVal dsAkt As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("PratiPromeniObj", New Object() {dsAkt, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiPromeniObj.
        ''' </summary>
        Public Function EndPratiPromeniObj(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as PratiPromeniObj; only the action name tells them apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiPromeniObjVpj", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiPromeniObjVpj(ByVal dsAkt As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Same layout as PratiPromeniObj, sent under "PratiPromeniObjVpj".
            Dim results() As Object = Me.Invoke("PratiPromeniObjVpj", New Object() {dsAkt, dsRezultat, ImeBaza})
            ' dsRezultat is replaced from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiPromeniObjVpj.
        ''' </summary>
        Public Function BeginPratiPromeniObjVpj(ByVal dsAkt As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("PratiPromeniObjVpj", New Object() {dsAkt, dsRezultat, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiPromeniObjVpj.
        ''' </summary>
        Public Function EndPratiPromeniObjVpj(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Sifra_Pat goes in; dsNapl is sent and replaced by results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiNaplata", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiNaplata(ByVal Sifra_Pat As String, ByRef dsNapl As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsNapl 1, ImeBaza 2.
            Dim results() As Object = Me.Invoke("ZemiNaplata", New Object() {Sifra_Pat, dsNapl, ImeBaza})
            ' dsNapl is reassigned from slot 1.
            dsNapl = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiNaplata.
        ''' </summary>
        Public Function BeginZemiNaplata(ByVal Sifra_Pat As String, ByVal dsNapl As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiNaplata", New Object() {Sifra_Pat, dsNapl, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiNaplata.
        ''' </summary>
        Public Function EndZemiNaplata(ByVal asyncResult As System.IAsyncResult, ByRef dsNapl As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsNapl.
            dsNapl = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiAsortProd5; dsAP returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiAsortProd", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiAsortProd(ByVal Sifra_Pat As String, ByRef dsAP As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Same three-slot request as ZemiAsortProd5, sent under "ZemiAsortProd".
            Dim results() As Object = Me.Invoke("ZemiAsortProd", New Object() {Sifra_Pat, dsAP, ImeBaza})
            ' dsAP comes from slot 1.
            dsAP = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiAsortProd.
        ''' </summary>
        Public Function BeginZemiAsortProd(ByVal Sifra_Pat As String, ByVal dsAP As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiAsortProd", New Object() {Sifra_Pat, dsAP, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiAsortProd.
        ''' </summary>
        Public Function EndZemiAsortProd(ByVal asyncResult As System.IAsyncResult, ByRef dsAP As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsAP.
            dsAP = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Mesec comes before Godina here, the opposite of ZemiPlanOstv. The compiler will not
        ''' catch a swap between the two Integers. dsAK returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiAktKlienti", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiAktKlienti(ByVal Sifra_OE As String, ByVal Mesec As Integer, ByVal Godina As Integer, ByRef dsAK As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_OE 0, Mesec 1, Godina 2, dsAK 3, ImeBaza 4. dsAK moves from 3
            ' to reply slot 1.
            Dim results() As Object = Me.Invoke("ZemiAktKlienti", New Object() {Sifra_OE, Mesec, Godina, dsAK, ImeBaza})
            ' dsAK is replaced from slot 1.
            dsAK = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiAktKlienti; Mesec and Godina are boxed in that order.
        ''' </summary>
        Public Function BeginZemiAktKlienti(ByVal Sifra_OE As String, ByVal Mesec As Integer, ByVal Godina As Integer, ByVal dsAK As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Array order matches ZemiAktKlienti.
            Return Me.BeginInvoke("ZemiAktKlienti", New Object() {Sifra_OE, Mesec, Godina, dsAK, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiAktKlienti.
        ''' </summary>
        Public Function EndZemiAktKlienti(ByVal asyncResult As System.IAsyncResult, ByRef dsAK As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsAK.
            dsAK = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsPK is first and returns at results(1). SamoGradovi is a String input.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiPodelbiKup", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiPodelbiKup(ByRef dsPK As System.Data.DataSet, ByVal SamoGradovi As String, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsPK 0, SamoGradovi 1, ImeBaza 2.
            Dim results() As Object = Me.Invoke("ZemiPodelbiKup", New Object() {dsPK, SamoGradovi, ImeBaza})
            ' dsPK is reassigned from slot 1.
            dsPK = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiPodelbiKup.
        ''' </summary>
        Public Function BeginZemiPodelbiKup(ByVal dsPK As System.Data.DataSet, ByVal SamoGradovi As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiPodelbiKup", New Object() {dsPK, SamoGradovi, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiPodelbiKup.
        ''' </summary>
        Public Function EndZemiPodelbiKup(ByVal asyncResult As System.IAsyncResult, ByRef dsPK As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsPK.
            dsPK = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Sifra_Reg comes before Sifra_Grad here, the reverse of ZemiKomint, ZemiProdMest and
        ''' ZemiSaldaKup. Both are String, so a call written in the other methods' order compiles
        ''' but sends each value under the other's name. dsIOS returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiIOS", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiIOS(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal Sifra_Pat As String, ByRef dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_KupOd 0, Sifra_KupDo 1, Sifra_Pat 2, dsIOS 3, Sifra_Reg 4,
            ' Sifra_Grad 5, ImeBaza 6. dsIOS moves from 3 to reply slot 1.
            Dim results() As Object = Me.Invoke("ZemiIOS", New Object() {Sifra_KupOd, Sifra_KupDo, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza})
            ' dsIOS is replaced from slot 1.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiIOS; Sifra_Reg still precedes Sifra_Grad.
        ''' </summary>
        Public Function BeginZemiIOS(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal Sifra_Pat As String, ByVal dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Array order matches ZemiIOS.
            Return Me.BeginInvoke("ZemiIOS", New Object() {Sifra_KupOd, Sifra_KupDo, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiIOS.
        ''' </summary>
        Public Function EndZemiIOS(ByVal asyncResult As System.IAsyncResult, ByRef dsIOS As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsIOS.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' OdKoiOe sits before Sifra_Pat. Sifra_Reg still comes before Sifra_Grad, as in ZemiIOS.
        ''' dsIOS returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiIOSOdOrgEd", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiIOSOdOrgEd(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal OdKoiOe As String, ByVal Sifra_Pat As String, ByRef dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String) As Boolean
            ' Eight request slots with OdKoiOe at 2; dsIOS moves from request slot 4 to reply slot
            ' 1.
            Dim results() As Object = Me.Invoke("ZemiIOSOdOrgEd", New Object() {Sifra_KupOd, Sifra_KupDo, OdKoiOe, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza})
            ' dsIOS comes from slot 1.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiIOSOdOrgEd.
        ''' </summary>
        Public Function BeginZemiIOSOdOrgEd(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal OdKoiOe As String, ByVal Sifra_Pat As String, ByVal dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiIOSOdOrgEd", New Object() {Sifra_KupOd, Sifra_KupDo, OdKoiOe, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiIOSOdOrgEd.
        ''' </summary>
        Public Function EndZemiIOSOdOrgEd(ByVal asyncResult As System.IAsyncResult, ByRef dsIOS As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsIOS.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiIOS, with Sifra_Reg before Sifra_Grad.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiIOSPoKomintPat", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiIOSPoKomintPat(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal Sifra_Pat As String, ByRef dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String) As Boolean
            ' Same seven-slot layout as ZemiIOS, sent under "ZemiIOSPoKomintPat".
            Dim results() As Object = Me.Invoke("ZemiIOSPoKomintPat", New Object() {Sifra_KupOd, Sifra_KupDo, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza})
            ' dsIOS is replaced from slot 1.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiIOSPoKomintPat.
        ''' </summary>
        Public Function BeginZemiIOSPoKomintPat(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal Sifra_Pat As String, ByVal dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiIOSPoKomintPat", New Object() {Sifra_KupOd, Sifra_KupDo, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiIOSPoKomintPat.
        ''' </summary>
        Public Function EndZemiIOSPoKomintPat(ByVal asyncResult As System.IAsyncResult, ByRef dsIOS As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsIOS.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiIOS. The output is named dsIOS here as well and returns at
        ''' results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiKartKup", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiKartKup(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal Sifra_Pat As String, ByRef dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String) As Boolean
            ' Same seven-slot layout as ZemiIOS, sent under "ZemiKartKup".
            Dim results() As Object = Me.Invoke("ZemiKartKup", New Object() {Sifra_KupOd, Sifra_KupDo, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza})
            ' dsIOS comes from slot 1.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiKartKup.
        ''' </summary>
        Public Function BeginZemiKartKup(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal Sifra_Pat As String, ByVal dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiKartKup", New Object() {Sifra_KupOd, Sifra_KupDo, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiKartKup.
        ''' </summary>
        Public Function EndZemiKartKup(ByVal asyncResult As System.IAsyncResult, ByRef dsIOS As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsIOS.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same positions as ZemiIOSOdOrgEd, but spelled OdKoiOE. VB ignores case, yet that
        ''' spelling is the XML element name sent, and XML names are case-sensitive.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiKartKupOdOrgEd", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiKartKupOdOrgEd(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal OdKoiOE As String, ByVal Sifra_Pat As String, ByRef dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String) As Boolean
            ' Eight request slots with OdKoiOE at 2; dsIOS moves from request slot 4 to reply slot
            ' 1.
            Dim results() As Object = Me.Invoke("ZemiKartKupOdOrgEd", New Object() {Sifra_KupOd, Sifra_KupDo, OdKoiOE, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza})
            ' dsIOS is replaced from slot 1.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiKartKupOdOrgEd; the parameter keeps the OdKoiOE spelling.
        ''' </summary>
        Public Function BeginZemiKartKupOdOrgEd(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal OdKoiOE As String, ByVal Sifra_Pat As String, ByVal dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiKartKupOdOrgEd", New Object() {Sifra_KupOd, Sifra_KupDo, OdKoiOE, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiKartKupOdOrgEd.
        ''' </summary>
        Public Function EndZemiKartKupOdOrgEd(ByVal asyncResult As System.IAsyncResult, ByRef dsIOS As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsIOS.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiIOS, with Sifra_Reg before Sifra_Grad.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiKartKupPoKomintPat", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiKartKupPoKomintPat(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal Sifra_Pat As String, ByRef dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String) As Boolean
            ' Same seven-slot layout as ZemiIOS, sent under "ZemiKartKupPoKomintPat".
            Dim results() As Object = Me.Invoke("ZemiKartKupPoKomintPat", New Object() {Sifra_KupOd, Sifra_KupDo, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza})
            ' dsIOS comes from slot 1.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiKartKupPoKomintPat.
        ''' </summary>
        Public Function BeginZemiKartKupPoKomintPat(ByVal Sifra_KupOd As String, ByVal Sifra_KupDo As String, ByVal Sifra_Pat As String, ByVal dsIOS As System.Data.DataSet, ByVal Sifra_Reg As String, ByVal Sifra_Grad As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiKartKupPoKomintPat", New Object() {Sifra_KupOd, Sifra_KupDo, Sifra_Pat, dsIOS, Sifra_Reg, Sifra_Grad, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiKartKupPoKomintPat.
        ''' </summary>
        Public Function EndZemiKartKupPoKomintPat(ByVal asyncResult As System.IAsyncResult, ByRef dsIOS As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsIOS.
            dsIOS = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsSalda is second and returns at results(1). OdKoiOe comes before Sifra_Kup, and
        ''' Sifra_Grad comes before Sifra_Reg, the opposite of ZemiIOS.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiSaldaKupOdOrgEd", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiSaldaKupOdOrgEd(ByVal Sifra_Pat As String, ByRef dsSalda As System.Data.DataSet, ByVal OdKoiOe As String, ByVal Sifra_Kup As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String) As Boolean
            ' Request slots: Sifra_Pat 0, dsSalda 1, OdKoiOe 2, Sifra_Kup 3, Sifra_Grad 4,
            ' Sifra_Reg 5, ImeBaza 6.
            Dim results() As Object = Me.Invoke("ZemiSaldaKupOdOrgEd", New Object() {Sifra_Pat, dsSalda, OdKoiOe, Sifra_Kup, Sifra_Grad, Sifra_Reg, ImeBaza})
            ' dsSalda is replaced from slot 1.
            dsSalda = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiSaldaKupOdOrgEd.
        ''' </summary>
        Public Function BeginZemiSaldaKupOdOrgEd(ByVal Sifra_Pat As String, ByVal dsSalda As System.Data.DataSet, ByVal OdKoiOe As String, ByVal Sifra_Kup As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiSaldaKupOdOrgEd", New Object() {Sifra_Pat, dsSalda, OdKoiOe, Sifra_Kup, Sifra_Grad, Sifra_Reg, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiSaldaKupOdOrgEd.
        ''' </summary>
        Public Function EndZemiSaldaKupOdOrgEd(ByVal asyncResult As System.IAsyncResult, ByRef dsSalda As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsSalda.
            dsSalda = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ZemiSaldaKupOdOrgEd without OdKoiOe. Sifra_Grad again comes before Sifra_Reg.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiSaldaKup", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiSaldaKup(ByVal Sifra_Pat As String, ByRef dsSalda As System.Data.DataSet, ByVal Sifra_Kup As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String) As Boolean
            ' Six request slots: Sifra_Pat 0, dsSalda 1, Sifra_Kup 2, Sifra_Grad 3, Sifra_Reg 4,
            ' ImeBaza 5.
            Dim results() As Object = Me.Invoke("ZemiSaldaKup", New Object() {Sifra_Pat, dsSalda, Sifra_Kup, Sifra_Grad, Sifra_Reg, ImeBaza})
            ' dsSalda comes from slot 1.
            dsSalda = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiSaldaKup.
        ''' </summary>
        Public Function BeginZemiSaldaKup(ByVal Sifra_Pat As String, ByVal dsSalda As System.Data.DataSet, ByVal Sifra_Kup As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiSaldaKup", New Object() {Sifra_Pat, dsSalda, Sifra_Kup, Sifra_Grad, Sifra_Reg, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiSaldaKup.
        ''' </summary>
        Public Function EndZemiSaldaKup(ByVal asyncResult As System.IAsyncResult, ByRef dsSalda As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsSalda.
            dsSalda = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsAmbal is first and returns at results(1). KlkDena is an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiAmbal", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiAmbal(ByRef dsAmbal As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsAmbal 0, KlkDena 1, ImeBaza 2.
            Dim results() As Object = Me.Invoke("ZemiAmbal", New Object() {dsAmbal, KlkDena, ImeBaza})
            ' dsAmbal is reassigned from slot 1.
            dsAmbal = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiAmbal.
        ''' </summary>
        Public Function BeginZemiAmbal(ByVal dsAmbal As System.Data.DataSet, ByVal KlkDena As Integer, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' KlkDena is boxed as an Integer.
            Return Me.BeginInvoke("ZemiAmbal", New Object() {dsAmbal, KlkDena, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiAmbal.
        ''' </summary>
        Public Function EndZemiAmbal(ByVal asyncResult As System.IAsyncResult, ByRef dsAmbal As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsAmbal.
            dsAmbal = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' OEZaZaliha sits between dsRezultat and ImeBaza. dsRezultat returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiNaracSoFakt", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiNaracSoFakt(ByVal dsNarac As System.Data.DataSet, ByVal dsStav As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal OEZaZaliha As String, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsNarac 0, dsStav 1, dsRezultat 2, OEZaZaliha 3, ImeBaza 4.
            ' dsRezultat moves from 2 to reply slot 1.
            Dim results() As Object = Me.Invoke("PratiNaracSoFakt", New Object() {dsNarac, dsStav, dsRezultat, OEZaZaliha, ImeBaza})
            ' dsRezultat is replaced from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiNaracSoFakt.
        ''' </summary>
        Public Function BeginPratiNaracSoFakt(ByVal dsNarac As System.Data.DataSet, ByVal dsStav As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal OEZaZaliha As String, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("PratiNaracSoFakt", New Object() {dsNarac, dsStav, dsRezultat, OEZaZaliha, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiNaracSoFakt.
        ''' </summary>
        Public Function EndPratiNaracSoFakt(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same first five parameters as PratiNaracSoFakt, with dsStavAmb added last; in PratiDokum
        ''' it is third. Only dsRezultat comes back, at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/PratiNaracSoFaktIAmb", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PratiNaracSoFaktIAmb(ByVal dsNarac As System.Data.DataSet, ByVal dsStav As System.Data.DataSet, ByRef dsRezultat As System.Data.DataSet, ByVal OEZaZaliha As String, ByVal ImeBaza As String, ByVal dsStavAmb As System.Data.DataSet) As Boolean
            ' Six request slots with dsStavAmb at 5; the reply still has only the Boolean and
            ' dsRezultat.
            Dim results() As Object = Me.Invoke("PratiNaracSoFaktIAmb", New Object() {dsNarac, dsStav, dsRezultat, OEZaZaliha, ImeBaza, dsStavAmb})
            ' dsRezultat comes from slot 1.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of PratiNaracSoFaktIAmb.
        ''' </summary>
        Public Function BeginPratiNaracSoFaktIAmb(ByVal dsNarac As System.Data.DataSet, ByVal dsStav As System.Data.DataSet, ByVal dsRezultat As System.Data.DataSet, ByVal OEZaZaliha As String, ByVal ImeBaza As String, ByVal dsStavAmb As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' dsStavAmb stays last among the inputs.
            Return Me.BeginInvoke("PratiNaracSoFaktIAmb", New Object() {dsNarac, dsStav, dsRezultat, OEZaZaliha, ImeBaza, dsStavAmb}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginPratiNaracSoFaktIAmb.
        ''' </summary>
        Public Function EndPratiNaracSoFaktIAmb(ByVal asyncResult As System.IAsyncResult, ByRef dsRezultat As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsRezultat.
            dsRezultat = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsCen is first and returns at results(1). Compared with ZemiCenovnik, Sifra_Kup is added
        ''' last.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiCenovnikSoOsnKup", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiCenovnikSoOsnKup(ByRef dsCen As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Pat As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal Sifra_Kup As String) As Boolean
            ' Request slots: dsCen 0, ImeBaza 1, Sifra_Pat 2, Sifra_Grad 3, Sifra_Reg 4, Sifra_Kup
            ' 5.
            Dim results() As Object = Me.Invoke("ZemiCenovnikSoOsnKup", New Object() {dsCen, ImeBaza, Sifra_Pat, Sifra_Grad, Sifra_Reg, Sifra_Kup})
            ' dsCen is replaced from slot 1.
            dsCen = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiCenovnikSoOsnKup.
        ''' </summary>
        Public Function BeginZemiCenovnikSoOsnKup(ByVal dsCen As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Pat As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal Sifra_Kup As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiCenovnikSoOsnKup", New Object() {dsCen, ImeBaza, Sifra_Pat, Sifra_Grad, Sifra_Reg, Sifra_Kup}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiCenovnikSoOsnKup.
        ''' </summary>
        Public Function EndZemiCenovnikSoOsnKup(ByVal asyncResult As System.IAsyncResult, ByRef dsCen As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsCen.
            dsCen = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsCen returns at results(1). Sifra_Grad comes before Sifra_Reg.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiCenovnik", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiCenovnik(ByRef dsCen As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Pat As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String) As Boolean
            ' Request slots: dsCen 0, ImeBaza 1, Sifra_Pat 2, Sifra_Grad 3, Sifra_Reg 4.
            Dim results() As Object = Me.Invoke("ZemiCenovnik", New Object() {dsCen, ImeBaza, Sifra_Pat, Sifra_Grad, Sifra_Reg})
            ' dsCen comes from slot 1.
            dsCen = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiCenovnik.
        ''' </summary>
        Public Function BeginZemiCenovnik(ByVal dsCen As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Pat As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiCenovnik", New Object() {dsCen, ImeBaza, Sifra_Pat, Sifra_Grad, Sifra_Reg}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiCenovnik.
        ''' </summary>
        Public Function EndZemiCenovnik(ByVal asyncResult As System.IAsyncResult, ByRef dsCen As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsCen.
            dsCen = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiCenovnik; dsSifKupArt returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiSifKupArt", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiSifKupArt(ByRef dsSifKupArt As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Pat As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String) As Boolean
            ' Same five-slot layout as ZemiCenovnik, sent under "ZemiSifKupArt".
            Dim results() As Object = Me.Invoke("ZemiSifKupArt", New Object() {dsSifKupArt, ImeBaza, Sifra_Pat, Sifra_Grad, Sifra_Reg})
            ' dsSifKupArt is replaced from slot 1.
            dsSifKupArt = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiSifKupArt.
        ''' </summary>
        Public Function BeginZemiSifKupArt(ByVal dsSifKupArt As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Pat As String, ByVal Sifra_Grad As String, ByVal Sifra_Reg As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiSifKupArt", New Object() {dsSifKupArt, ImeBaza, Sifra_Pat, Sifra_Grad, Sifra_Reg}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiSifKupArt.
        ''' </summary>
        Public Function EndZemiSifKupArt(ByVal asyncResult As System.IAsyncResult, ByRef dsSifKupArt As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsSifKupArt.
            dsSifKupArt = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Godina comes before Mesec here, while ZemiAktKlienti takes Mesec first. Both are
        ''' Integer, so a swapped call compiles. dsPlanOstv returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiPlanOstv", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiPlanOstv(ByRef dsPlanOstv As System.Data.DataSet, ByVal ImeBaza As String, ByVal Korisnik As String, ByVal Pwd As String, ByVal Godina As Integer, ByVal Mesec As Integer) As Boolean
            ' Request slots: dsPlanOstv 0, ImeBaza 1, Korisnik 2, Pwd 3, Godina 4, Mesec 5. The
            ' three Strings after dsPlanOstv are positional and would compile in any order.
            Dim results() As Object = Me.Invoke("ZemiPlanOstv", New Object() {dsPlanOstv, ImeBaza, Korisnik, Pwd, Godina, Mesec})
            ' dsPlanOstv comes from slot 1.
            dsPlanOstv = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiPlanOstv; Godina and Mesec are boxed in that order.
        ''' </summary>
        Public Function BeginZemiPlanOstv(ByVal dsPlanOstv As System.Data.DataSet, ByVal ImeBaza As String, ByVal Korisnik As String, ByVal Pwd As String, ByVal Godina As Integer, ByVal Mesec As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiPlanOstv", New Object() {dsPlanOstv, ImeBaza, Korisnik, Pwd, Godina, Mesec}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiPlanOstv.
        ''' </summary>
        Public Function EndZemiPlanOstv(ByVal asyncResult As System.IAsyncResult, ByRef dsPlanOstv As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsPlanOstv.
            dsPlanOstv = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsKolRab is sent and replaced by results(1); ImeBaza is the only input.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiKolicRabat", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiKolicRabat(ByRef dsKolRab As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsKolRab 0, ImeBaza 1.
            Dim results() As Object = Me.Invoke("ZemiKolicRabat", New Object() {dsKolRab, ImeBaza})
            ' dsKolRab is reassigned from slot 1.
            dsKolRab = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiKolicRabat.
        ''' </summary>
        Public Function BeginZemiKolicRabat(ByVal dsKolRab As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiKolicRabat", New Object() {dsKolRab, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiKolicRabat.
        ''' </summary>
        Public Function EndZemiKolicRabat(ByVal asyncResult As System.IAsyncResult, ByRef dsKolRab As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsKolRab.
            dsKolRab = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsKatPr is sent and replaced by results(1); ImeBaza is the only input.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiKatPriorVidObj", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiKatPriorVidObj(ByRef dsKatPr As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsKatPr 0, ImeBaza 1.
            Dim results() As Object = Me.Invoke("ZemiKatPriorVidObj", New Object() {dsKatPr, ImeBaza})
            ' dsKatPr comes from slot 1.
            dsKatPr = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiKatPriorVidObj.
        ''' </summary>
        Public Function BeginZemiKatPriorVidObj(ByVal dsKatPr As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiKatPriorVidObj", New Object() {dsKatPr, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiKatPriorVidObj.
        ''' </summary>
        Public Function EndZemiKatPriorVidObj(ByVal asyncResult As System.IAsyncResult, ByRef dsKatPr As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsKatPr.
            dsKatPr = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' dsUslKomerc is sent and replaced by results(1). ZemiUslKomercPerSoPodelArt has the same
        ''' signature but is a separate operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiUslKomercPer", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiUslKomercPer(ByRef dsUslKomerc As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Request slots: dsUslKomerc 0, ImeBaza 1.
            Dim results() As Object = Me.Invoke("ZemiUslKomercPer", New Object() {dsUslKomerc, ImeBaza})
            ' dsUslKomerc is replaced from slot 1.
            dsUslKomerc = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiUslKomercPer.
        ''' </summary>
        Public Function BeginZemiUslKomercPer(ByVal dsUslKomerc As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiUslKomercPer", New Object() {dsUslKomerc, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiUslKomercPer.
        ''' </summary>
        Public Function EndZemiUslKomercPer(ByVal asyncResult As System.IAsyncResult, ByRef dsUslKomerc As System.Data.DataSet) As Boolean
            ' Waits if needed.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsUslKomerc.
            dsUslKomerc = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Same signature as ZemiUslKomercPer; only the action name tells them apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiUslKomercPerSoPodelArt", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiUslKomercPerSoPodelArt(ByRef dsUslKomerc As System.Data.DataSet, ByVal ImeBaza As String) As Boolean
            ' Same two-slot layout as ZemiUslKomercPer, sent under "ZemiUslKomercPerSoPodelArt".
            Dim results() As Object = Me.Invoke("ZemiUslKomercPerSoPodelArt", New Object() {dsUslKomerc, ImeBaza})
            ' dsUslKomerc comes from slot 1.
            dsUslKomerc = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiUslKomercPerSoPodelArt.
        ''' </summary>
        Public Function BeginZemiUslKomercPerSoPodelArt(ByVal dsUslKomerc As System.Data.DataSet, ByVal ImeBaza As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Inputs in signature order.
            Return Me.BeginInvoke("ZemiUslKomercPerSoPodelArt", New Object() {dsUslKomerc, ImeBaza}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiUslKomercPerSoPodelArt.
        ''' </summary>
        Public Function EndZemiUslKomercPerSoPodelArt(ByVal asyncResult As System.IAsyncResult, ByRef dsUslKomerc As System.Data.DataSet) As Boolean
            ' Blocks until done.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsUslKomerc.
            dsUslKomerc = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' ZemiAkciiPromo with Sifra_Pat added after ImeBaza. dsAkc returns at results(1).
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wMobSrv/wMobService/ZemiAkciiPromoZaPat", RequestNamespace:="http://wMobSrv/wMobService", ResponseNamespace:="http://wMobSrv/wMobService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZemiAkciiPromoZaPat(ByRef dsAkc As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Pat As String) As Boolean
            ' Request slots: dsAkc 0, ImeBaza 1, Sifra_Pat 2. The reply has the Boolean and dsAkc.
            Dim results() As Object = Me.Invoke("ZemiAkciiPromoZaPat", New Object() {dsAkc, ImeBaza, Sifra_Pat})
            ' dsAkc is replaced from slot 1, or becomes Nothing on an empty slot.
            dsAkc = CType(results(1),System.Data.DataSet)
            ' Returns the Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of ZemiAkciiPromoZaPat.
        ''' </summary>
        Public Function BeginZemiAkciiPromoZaPat(ByVal dsAkc As System.Data.DataSet, ByVal ImeBaza As String, ByVal Sifra_Pat As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' ImeBaza precedes Sifra_Pat, as in the synchronous call.
            Return Me.BeginInvoke("ZemiAkciiPromoZaPat", New Object() {dsAkc, ImeBaza, Sifra_Pat}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes BeginZemiAkciiPromoZaPat and replaces dsAkc.
        ''' </summary>
        Public Function EndZemiAkciiPromoZaPat(ByVal asyncResult As System.IAsyncResult, ByRef dsAkc As System.Data.DataSet) As Boolean
            ' Waits if the call is still running; any fault is rethrown here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 1 is dsAkc.
            dsAkc = CType(results(1),System.Data.DataSet)
            ' Index 0 is the Boolean.
            Return CType(results(0),Boolean)
        End Function
    End Class
End Namespace
