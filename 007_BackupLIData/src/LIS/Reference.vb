' Turns calls on a local class into SOAP requests to a remote web service: LISService sends each
' call as an HTTP SOAP request and converts the reply back into typed objects. The plain classes
' after it (item summaries, full entries with links, users, groups, hide pairs, web references)
' are the records carried in those messages, and their public field names become XML element
' names. Each operation has a blocking form, and all but IsAttachmentPresent also have a Begin/End
' pair for asynchronous use, where End must receive the IAsyncResult that the matching Begin
' returned. The client keeps no session: every operation except IsDatabaseSynchronisable sends the
' user id and password again as its first two arguments. The only state shared across calls is the
' endpoint Url and the other settings of the base protocol class.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LIS
    
    ''' <summary>
    ''' The binding name ties this class to the named SOAP binding, and the XML namespace here and
    ''' on each method decides the namespace of every request element, so it must match the
    ''' server's. DebuggerStepThrough makes the debugger step over these members, so to see a call
    ''' fail, break on the exception or inside the base class. DesignerCategory("code") makes the
    ''' class open as code rather than in the component designer.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="LISServiceSoap", [Namespace]:="http://www.quadevik.com"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LISService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Creating an instance opens no connection. Requests go out only when an operation is
        ''' called, each as its own HTTP POST to the current Url.
        ''' </summary>
        Public Sub New()
            ' Runs the base protocol setup first, so its defaults, such as the request timeout,
            ' exist before the endpoint is assigned.
            MyBase.New
            ' Points at a service on the local machine. To target another server, set Url after
            ' construction and before the first call, because each request reads the property when
            ' it is sent.
            Me.Url = "http://localhost:54141/LISService.asmx"
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetBasicItemList", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetBasicItemList(ByVal userId As String, ByVal password As String) As BasicItemData()
            ' Invoke looks up this method's SoapDocumentMethod settings by the name passed as its
            ' first argument, so that string must stay equal to the VB method's name. The object
            ' array is matched to the parameters by position. In wrapped literal style, each
            ' parameter name (userId, password) becomes an XML element name, so renaming or
            ' reordering parameters changes what the server receives. Server faults come out of
            ' this call as SoapException and transport failures as WebException.
            Dim results() As Object = Me.Invoke("GetBasicItemList", New Object() {userId, password})
            ' Invoke returns the return value at index 0, followed by any ByRef values; there are
            ' none here. CType of Nothing to an array type gives Nothing, so a reply without a
            ' result element reaches the caller as Nothing rather than as an empty array.
            Return CType(results(0),BasicItemData())
        End Function
        
        '''<remarks/>
        Public Function BeginGetBasicItemList(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same request without blocking and returns at once. The callback runs once
            ' the reply has arrived and may run on a thread other than the caller's. asyncState
            ' comes back unchanged through IAsyncResult.AsyncState.
            Return Me.BeginInvoke("GetBasicItemList", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetBasicItemList(ByVal asyncResult As System.IAsyncResult) As BasicItemData()
            ' EndInvoke blocks until the call begun by BeginGetBasicItemList completes, then
            ' rethrows any fault or transport error from it, so errors appear here and not at
            ' Begin. It must be given the exact IAsyncResult that Begin returned.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Unpacks the result the same way as the blocking form: index 0 is the deserialized
            ' summary array.
            Return CType(results(0),BasicItemData())
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetBasicItemList2", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetBasicItemList2(ByVal userId As String, ByVal password As String) As BasicItemData()
            ' Uses the same arguments and reply type as GetBasicItemList but is addressed to the
            ' GetBasicItemList2 operation. Only the SOAPAction and the wrapper element name
            ' differ, so whatever separates the two results is decided on the server.
            Dim results() As Object = Me.Invoke("GetBasicItemList2", New Object() {userId, password})
            ' The elements hold only an ItemId and a WhenLastChanged time. Getting an item's full
            ' content takes a separate GetItem or GetItem2 call per id.
            Return CType(results(0),BasicItemData())
        End Function
        
        '''<remarks/>
        Public Function BeginGetBasicItemList2(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts GetBasicItemList2 without blocking. Finish it with EndGetBasicItemList2.
            Return Me.BeginInvoke("GetBasicItemList2", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetBasicItemList2(ByVal asyncResult As System.IAsyncResult) As BasicItemData()
            ' Waits if the reply has not arrived yet. When called from inside the callback it does
            ' not block, because the call has already completed by then.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the summary array, or Nothing when the reply holds no array element.
            Return CType(results(0),BasicItemData())
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetItem", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetItem(ByVal userId As String, ByVal password As String, ByVal itemId As Integer) As LisEntry
            ' itemId is boxed into the argument array and sent as an int element named itemId. The
            ' client does not check its value, so zero or negative ids reach the server unchanged.
            Dim results() As Object = Me.Invoke("GetItem", New Object() {userId, password, itemId})
            ' A reply without an entry element gives Nothing here, so check for it before reading
            ' fields. Date fields missing from the reply keep the Date default value.
            Return CType(results(0),LisEntry)
        End Function
        
        '''<remarks/>
        Public Function BeginGetItem(ByVal userId As String, ByVal password As String, ByVal itemId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The itemId value is copied into the argument array at this point, so later changes
            ' to the caller's variable do not affect the request.
            Return Me.BeginInvoke("GetItem", New Object() {userId, password, itemId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetItem(ByVal asyncResult As System.IAsyncResult) As LisEntry
            ' Completes a GetItem request started with BeginGetItem and rethrows its errors.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Index 0 holds the deserialized LisEntry, including its nested Links array and its
            ' string arrays.
            Return CType(results(0),LisEntry)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetItem2", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetItem2(ByVal userId As String, ByVal password As String, ByVal itemId As Integer) As LisEntry
            ' Same shape as GetItem but addressed to the GetItem2 operation. Any difference
            ' between the two exists only on the server.
            Dim results() As Object = Me.Invoke("GetItem2", New Object() {userId, password, itemId})
            ' Which LisEntry fields are filled depends on what the server's GetItem2 puts in the
            ' reply.
            Return CType(results(0),LisEntry)
        End Function
        
        '''<remarks/>
        Public Function BeginGetItem2(ByVal userId As String, ByVal password As String, ByVal itemId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts GetItem2 without blocking. Complete it with EndGetItem2.
            Return Me.BeginInvoke("GetItem2", New Object() {userId, password, itemId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetItem2(ByVal asyncResult As System.IAsyncResult) As LisEntry
            ' Waits for the GetItem2 exchange to finish and surfaces any failure from it.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),LisEntry)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/DeleteItem", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteItem(ByVal userId As String, ByVal password As String, ByVal itemId As Integer)
            ' Invoke's result array is thrown away. Success shows only as the absence of an
            ' exception, and nothing returned says whether an item was actually removed.
            Me.Invoke("DeleteItem", New Object() {userId, password, itemId})
        End Sub
        
        '''<remarks/>
        Public Function BeginDeleteItem(ByVal userId As String, ByVal password As String, ByVal itemId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts a delete without blocking. The delete is confirmed only once EndDeleteItem
            ' returns without throwing.
            Return Me.BeginInvoke("DeleteItem", New Object() {userId, password, itemId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndDeleteItem(ByVal asyncResult As System.IAsyncResult)
            ' Returns nothing. It exists to wait for completion and to surface any fault from the
            ' delete.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/UpdateItem", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateItem(ByVal userId As String, ByVal password As String, ByVal entry As LisEntry)
            ' The whole LisEntry, including its Links, IndexEntries and ExcludedGroups arrays, is
            ' serialized into the request. Its public field names become element names, so
            ' renaming a LisEntry field changes the message the server parses.
            Me.Invoke("UpdateItem", New Object() {userId, password, entry})
        End Sub
        
        '''<remarks/>
        Public Function BeginUpdateItem(ByVal userId As String, ByVal password As String, ByVal entry As LisEntry, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The request body may be written after Begin has returned, so leave the entry
            ' unchanged until EndUpdateItem returns.
            Return Me.BeginInvoke("UpdateItem", New Object() {userId, password, entry}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndUpdateItem(ByVal asyncResult As System.IAsyncResult)
            ' Finishes UpdateItem. Any server fault from the update is thrown here.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/AddItem", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AddItem(ByVal userId As String, ByVal password As String, ByVal entry As LisEntry)
            ' Sends a full entry to be added. The ItemId inside the entry is sent with it, and
            ' whether the server keeps or replaces it is decided there.
            Me.Invoke("AddItem", New Object() {userId, password, entry})
        End Sub
        
        '''<remarks/>
        Public Function BeginAddItem(ByVal userId As String, ByVal password As String, ByVal entry As LisEntry, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Non-blocking AddItem. As with BeginUpdateItem, leave the entry unchanged until the
            ' call completes.
            Return Me.BeginInvoke("AddItem", New Object() {userId, password, entry}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndAddItem(ByVal asyncResult As System.IAsyncResult)
            ' Waits for AddItem to finish and rethrows its failure, if any.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/IsEntryInDatabase", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsEntryInDatabase(ByVal userId As String, ByVal password As String, ByVal itemId As Integer) As Boolean
            ' Asks whether itemId is present on the server. The answer comes back as a boolean
            ' element inside the wrapped response.
            Dim results() As Object = Me.Invoke("IsEntryInDatabase", New Object() {userId, password, itemId})
            ' Converts the boxed Boolean at index 0 back to a Boolean value. A False here is a
            ' real server answer, because a failed call throws instead of returning.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginIsEntryInDatabase(ByVal userId As String, ByVal password As String, ByVal itemId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the existence check without blocking.
            Return Me.BeginInvoke("IsEntryInDatabase", New Object() {userId, password, itemId}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndIsEntryInDatabase(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Completes the existence check begun by BeginIsEntryInDatabase.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the server's True or False for that id.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/UpdateLisUsers", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateLisUsers(ByVal userId As String, ByVal password As String, ByVal lisUsers() As LisUser)
            ' The LisUser array is sent whole, each element with its UserId, Password and nested
            ' BelongsTo group. An empty array is written as an empty element, while Nothing leaves
            ' the element out, so the two requests differ.
            Me.Invoke("UpdateLisUsers", New Object() {userId, password, lisUsers})
        End Sub
        
        '''<remarks/>
        Public Function BeginUpdateLisUsers(ByVal userId As String, ByVal password As String, ByVal lisUsers() As LisUser, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The argument list holds a reference to the caller's array, not a copy, so leave the
            ' array unchanged until the call completes.
            Return Me.BeginInvoke("UpdateLisUsers", New Object() {userId, password, lisUsers}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndUpdateLisUsers(ByVal asyncResult As System.IAsyncResult)
            ' Completes UpdateLisUsers and surfaces any fault.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/UpdateLisWebUsers", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateLisWebUsers(ByVal userId As String, ByVal password As String, ByVal lisUsers() As LisUser)
            ' Same argument shape as UpdateLisUsers, sent under the UpdateLisWebUsers operation.
            ' The parameter is still named lisUsers, and that name is the element the server
            ' reads.
            Me.Invoke("UpdateLisWebUsers", New Object() {userId, password, lisUsers})
        End Sub
        
        '''<remarks/>
        Public Function BeginUpdateLisWebUsers(ByVal userId As String, ByVal password As String, ByVal lisUsers() As LisUser, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts UpdateLisWebUsers without blocking.
            Return Me.BeginInvoke("UpdateLisWebUsers", New Object() {userId, password, lisUsers}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndUpdateLisWebUsers(ByVal asyncResult As System.IAsyncResult)
            ' Waits for UpdateLisWebUsers to end and rethrows its errors.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetWebReferences", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebReferences(ByVal userId As String, ByVal password As String, ByVal startAt As Integer, ByVal endAt As Integer) As WebReference()
            ' startAt and endAt are sent unchanged as two int elements. The client neither orders
            ' nor checks them, so a call with startAt 10 and endAt 5 reaches the server exactly as
            ' given.
            Dim results() As Object = Me.Invoke("GetWebReferences", New Object() {userId, password, startAt, endAt})
            ' Each WebReference carries a Url, ItemId, ItemTitle and SequenceNumber. The array
            ' keeps the order of the elements in the reply.
            Return CType(results(0),WebReference())
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebReferences(ByVal userId As String, ByVal password As String, ByVal startAt As Integer, ByVal endAt As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both bounds are copied into the argument array at this point, before the request
            ' starts.
            Return Me.BeginInvoke("GetWebReferences", New Object() {userId, password, startAt, endAt}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebReferences(ByVal asyncResult As System.IAsyncResult) As WebReference()
            ' Completes the ranged query begun by BeginGetWebReferences.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the deserialized WebReference array, or Nothing if the reply held none.
            Return CType(results(0),WebReference())
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetWebUsers", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebUsers(ByVal userId As String, ByVal password As String) As LisUser()
            ' Each returned user has its group nested in BelongsTo. Literal XML carries no object
            ' references, so two users in the same group get two separate LisGroup instances with
            ' equal fields.
            Dim results() As Object = Me.Invoke("GetWebUsers", New Object() {userId, password})
            Return CType(results(0),LisUser())
        End Function
        
        '''<remarks/>
        Public Function BeginGetWebUsers(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts GetWebUsers without blocking.
            Return Me.BeginInvoke("GetWebUsers", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetWebUsers(ByVal asyncResult As System.IAsyncResult) As LisUser()
            ' Completes GetWebUsers and rethrows its errors.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),LisUser())
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetMaintenanceUsers", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMaintenanceUsers(ByVal userId As String, ByVal password As String) As LisUser()
            ' Same reply type as GetWebUsers but a different operation, so which users each one
            ' returns is up to the server.
            Dim results() As Object = Me.Invoke("GetMaintenanceUsers", New Object() {userId, password})
            Return CType(results(0),LisUser())
        End Function
        
        '''<remarks/>
        Public Function BeginGetMaintenanceUsers(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts GetMaintenanceUsers without blocking.
            Return Me.BeginInvoke("GetMaintenanceUsers", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetMaintenanceUsers(ByVal asyncResult As System.IAsyncResult) As LisUser()
            ' Completes GetMaintenanceUsers and returns the same kind of array as the blocking
            ' form.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),LisUser())
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetGroupList", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGroupList(ByVal userId As String, ByVal password As String) As LisGroup()
            ' Each LisGroup carries an id, a description and four Boolean display flags.
            Dim results() As Object = Me.Invoke("GetGroupList", New Object() {userId, password})
            Return CType(results(0),LisGroup())
        End Function
        
        '''<remarks/>
        Public Function BeginGetGroupList(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts GetGroupList without blocking.
            Return Me.BeginInvoke("GetGroupList", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetGroupList(ByVal asyncResult As System.IAsyncResult) As LisGroup()
            ' Completes GetGroupList and rethrows its errors.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),LisGroup())
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetGroupHideList", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGroupHideList(ByVal userId As String, ByVal password As String) As LisHide()
            ' Each LisHide pairs an ItemId with a GroupId string.
            Dim results() As Object = Me.Invoke("GetGroupHideList", New Object() {userId, password})
            Return CType(results(0),LisHide())
        End Function
        
        '''<remarks/>
        Public Function BeginGetGroupHideList(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts GetGroupHideList without blocking.
            Return Me.BeginInvoke("GetGroupHideList", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetGroupHideList(ByVal asyncResult As System.IAsyncResult) As LisHide()
            ' Completes GetGroupHideList and rethrows its errors.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),LisHide())
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/AddUpdateGroupList", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AddUpdateGroupList(ByVal userId As String, ByVal password As String, ByVal newGroups() As LisGroup)
            ' Sends the whole set of groups in one request, in array order. Whether each group is
            ' added or updated is decided by the server.
            Me.Invoke("AddUpdateGroupList", New Object() {userId, password, newGroups})
        End Sub
        
        '''<remarks/>
        Public Function BeginAddUpdateGroupList(ByVal userId As String, ByVal password As String, ByVal newGroups() As LisGroup, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The groups array is shared by reference with the argument list, so leave it
            ' unchanged until the call completes.
            Return Me.BeginInvoke("AddUpdateGroupList", New Object() {userId, password, newGroups}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndAddUpdateGroupList(ByVal asyncResult As System.IAsyncResult)
            ' Completes AddUpdateGroupList. There is no return value, so success means no
            ' exception was thrown.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/CleanGroupList", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub CleanGroupList(ByVal userId As String, ByVal password As String, ByVal newGroups() As LisGroup)
            ' Same argument type and element name (newGroups) as AddUpdateGroupList, sent to
            ' CleanGroupList. Only the server-side operation differs.
            Me.Invoke("CleanGroupList", New Object() {userId, password, newGroups})
        End Sub
        
        '''<remarks/>
        Public Function BeginCleanGroupList(ByVal userId As String, ByVal password As String, ByVal newGroups() As LisGroup, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts CleanGroupList without blocking.
            Return Me.BeginInvoke("CleanGroupList", New Object() {userId, password, newGroups}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndCleanGroupList(ByVal asyncResult As System.IAsyncResult)
            ' Completes CleanGroupList and rethrows its errors.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/UpdateHides", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateHides(ByVal userId As String, ByVal password As String, ByVal newHides() As LisHide)
            ' Sends the LisHide array as the newHides element in one request.
            Me.Invoke("UpdateHides", New Object() {userId, password, newHides})
        End Sub
        
        '''<remarks/>
        Public Function BeginUpdateHides(ByVal userId As String, ByVal password As String, ByVal newHides() As LisHide, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts UpdateHides without blocking. Leave the array unchanged until the call ends.
            Return Me.BeginInvoke("UpdateHides", New Object() {userId, password, newHides}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Sub EndUpdateHides(ByVal asyncResult As System.IAsyncResult)
            ' Completes UpdateHides and rethrows its errors.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/IsAttachmentPresent", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsAttachmentPresent(ByVal userId As String, ByVal password As String, ByVal attachmentName As String) As Boolean
            ' attachmentName is sent as a string element. This operation is offered only as a
            ' blocking call, so calling it from a UI thread waits for the whole round trip.
            Dim results() As Object = Me.Invoke("IsAttachmentPresent", New Object() {userId, password, attachmentName})
            ' Converts the boxed result at index 0 to Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/HasGroups", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HasGroups(ByVal userId As String, ByVal password As String) As Boolean
            ' Sends only the credentials and returns the server's answer about whether any groups
            ' exist.
            Dim results() As Object = Me.Invoke("HasGroups", New Object() {userId, password})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginHasGroups(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts HasGroups without blocking.
            Return Me.BeginInvoke("HasGroups", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndHasGroups(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Completes HasGroups and rethrows its errors.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/TestIdAndPassword", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TestIdAndPassword(ByVal userId As String, ByVal password As String) As Boolean
            ' Sends only the credentials. A False reply and a thrown exception are different
            ' outcomes, because a fault or network error is thrown and never comes back as False.
            Dim results() As Object = Me.Invoke("TestIdAndPassword", New Object() {userId, password})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginTestIdAndPassword(ByVal userId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the credential test without blocking.
            Return Me.BeginInvoke("TestIdAndPassword", New Object() {userId, password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndTestIdAndPassword(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Completes the credential test. A transport failure is thrown here and does not mean
            ' the credentials were rejected.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/IsDatabaseSynchronisable", RequestNamespace:="http://www.quadevik.com", ResponseNamespace:="http://www.quadevik.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsDatabaseSynchronisable() As Boolean
            ' New Object(-1) {} declares an upper bound of -1, giving an array of length 0, which
            ' matches the empty parameter list. This is the one operation that sends no user id or
            ' password.
            Dim results() As Object = Me.Invoke("IsDatabaseSynchronisable", New Object(-1) {})
            ' Returns the server's Boolean answer from index 0.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginIsDatabaseSynchronisable(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Uses the same empty argument array to start the call without blocking.
            Return Me.BeginInvoke("IsDatabaseSynchronisable", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndIsDatabaseSynchronisable(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Completes the call begun by BeginIsDatabaseSynchronisable and rethrows its errors.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the Boolean unpacked from index 0, as the blocking form does.
            Return CType(results(0),Boolean)
        End Function
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.quadevik.com")>  _
    Public Class BasicItemData
        
        '''<remarks/>
        Public ItemId As Integer
        
        '''<remarks/>
        Public WhenLastChanged As Date
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.quadevik.com")>  _
    Public Class LisHide
        
        '''<remarks/>
        Public ItemId As Integer
        
        '''<remarks/>
        Public GroupId As String
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.quadevik.com")>  _
    Public Class WebReference
        
        '''<remarks/>
        Public Url As String
        
        '''<remarks/>
        Public ItemId As Integer
        
        '''<remarks/>
        Public ItemTitle As String
        
        '''<remarks/>
        Public SequenceNumber As Integer
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.quadevik.com")>  _
    Public Class LisGroup
        
        '''<remarks/>
        Public GroupId As String
        
        '''<remarks/>
        Public GroupDescription As String
        
        '''<remarks/>
        Public ShowMore As Boolean
        
        '''<remarks/>
        Public ShowSoftKeys As Boolean
        
        '''<remarks/>
        Public ShowLogin As Boolean
        
        '''<remarks/>
        Public ShowChangePassword As Boolean
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.quadevik.com")>  _
    Public Class LisUser
        
        '''<remarks/>
        Public UserId As String
        
        '''<remarks/>
        Public Password As String
        
        '''<remarks/>
        Public BelongsTo As LisGroup
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.quadevik.com")>  _
    Public Class LisLink
        
        '''<remarks/>
        Public LinkId As Integer
        
        '''<remarks/>
        Public WebLink As Boolean
        
        '''<remarks/>
        Public SequenceNumber As Integer
        
        '''<remarks/>
        Public Address As String
        
        '''<remarks/>
        Public AddressDescription As String
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.quadevik.com")>  _
    Public Class LisEntry
        
        '''<remarks/>
        Public ItemId As Integer
        
        '''<remarks/>
        Public ItemTitle As String
        
        '''<remarks/>
        Public ItemRef As String
        
        '''<remarks/>
        Public ItemText As String
        
        '''<remarks/>
        Public SearchTerms As String
        
        '''<remarks/>
        Public WhenAdded As Date
        
        '''<remarks/>
        Public WhenLastChanged As Date
        
        '''<remarks/>
        Public ModifiedBy As String
        
        '''<remarks/>
        Public ReviewDate As Date
        
        '''<remarks/>
        Public ItemPopularity As Integer
        
        '''<remarks/>
        Public RequiresPTags As Boolean
        
        '''<remarks/>
        Public SearchTextOnly As String
        
        '''<remarks/>
        Public IndexEntries() As String
        
        '''<remarks/>
        Public Links() As LisLink
        
        '''<remarks/>
        Public ExcludedGroups() As String
    End Class
End Namespace
