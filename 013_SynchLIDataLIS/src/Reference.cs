/*
 * Client-side proxy for a SOAP web service. LISService turns each call into a document/literal
 * SOAP request posted to its Url, and the plain classes below carry the data that XmlSerializer
 * writes into and reads out of those messages. Every operation comes in three forms: a blocking
 * call through Invoke, and a Begin/End pair through BeginInvoke and EndInvoke, all three passing
 * the same arguments in the same order. Except for IsDatabaseSynchronisable, every operation sends
 * userId and password as its first two parameters. Typed results are cast from the first slot of
 * the object array the base class returns, and the base class holds the Url and connection
 * settings shared by all calls on one instance.
 */
namespace SynchLIData.LIS {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    /// <summary>
    /// DebuggerStepThrough makes the debugger step over these members. The binding attribute names
    /// the SOAP binding and the XML namespace used for the request and response wrapper elements,
    /// and that namespace must agree with the one in every per-method attribute below.
    /// </summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="LISServiceSoap", Namespace="http://www.quadevik.com")]
    public class LISService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Sets a fixed default endpoint on the local machine. Callers that talk to another server
        /// assign Url after construction and before the first call, because every Invoke and
        /// BeginInvoke reads Url when the request is built.
        /// </summary>
        public LISService() {
            this.Url = "http://localhost:54141/lisservice.asmx";
        }
        
        /// <summary>
        /// The first argument becomes the SOAPAction header. Literal use with Wrapped style puts
        /// the two parameters as child elements of a GetBasicItemList element in the request
        /// namespace, and the reply is read from the matching response element; the same pattern
        /// repeats for every operation below.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetBasicItemList", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public BasicItemData[] GetBasicItemList(string userId, string password) {
            // Invoke looks up this method by the name string, so the string must equal the C#
            // method name exactly. The array must list the arguments in signature order because
            // they are matched to parameters by position. The call blocks until the reply arrives;
            // a SOAP fault surfaces as SoapException and an HTTP failure as WebException.
            object[] results = this.Invoke("GetBasicItemList", new object[] {
                        userId,
                        password});
            // results[0] holds the deserialized return value, and any out parameters would follow
            // it. A missing result element deserializes to null and an empty one to a zero-length
            // array, so callers check both before iterating.
            return ((BasicItemData[])(results[0]));
        }
        
        /// <summary>
        /// Starts the same request without blocking and returns at once. The callback, when not
        /// null, runs after the reply arrives, and asyncState is handed back through the returned
        /// IAsyncResult's AsyncState.
        /// </summary>
        public System.IAsyncResult BeginGetBasicItemList(string userId, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetBasicItemList", new object[] {
                        userId,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Must receive the IAsyncResult from BeginGetBasicItemList. EndInvoke waits if the call
        /// has not finished and rethrows any fault or transport error here rather than in the Begin
        /// method; a result from another operation's Begin method leaves results[0] holding a
        /// different type, or missing.
        /// </summary>
        public BasicItemData[] EndGetBasicItemList(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((BasicItemData[])(results[0]));
        }
        
        /// <summary>
        /// A separate operation with its own SOAPAction and wrapper element, but the same
        /// parameters and result type as GetBasicItemList. The proxy treats the two identically, so
        /// any difference between them comes from how the service answers.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetBasicItemList2", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public BasicItemData[] GetBasicItemList2(string userId, string password) {
            object[] results = this.Invoke("GetBasicItemList2", new object[] {
                        userId,
                        password});
            return ((BasicItemData[])(results[0]));
        }
        
        /// <summary>
        /// Same non-blocking pattern as BeginGetBasicItemList, with only the operation name
        /// changed.
        /// </summary>
        public System.IAsyncResult BeginGetBasicItemList2(string userId, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetBasicItemList2", new object[] {
                        userId,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Pair only with BeginGetBasicItemList2, since EndInvoke takes the operation from the
        /// IAsyncResult rather than from this method's name.
        /// </summary>
        public BasicItemData[] EndGetBasicItemList2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((BasicItemData[])(results[0]));
        }
        
        /// <summary>
        /// Adds an int itemId after the credentials, which is written as a third child element of
        /// the request wrapper.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetItem", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LisEntry GetItem(string userId, string password, int itemId) {
            // itemId is boxed into the argument array and serialized as an integer element. The
            // single reply element is cast to LisEntry, whose public fields XmlSerializer fills by
            // element name.
            object[] results = this.Invoke("GetItem", new object[] {
                        userId,
                        password,
                        itemId});
            return ((LisEntry)(results[0]));
        }
        
        /// <summary>
        /// The argument array here must match GetItem's in order and count, because BeginInvoke
        /// also maps values to parameters by position.
        /// </summary>
        public System.IAsyncResult BeginGetItem(string userId, string password, int itemId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetItem", new object[] {
                        userId,
                        password,
                        itemId}, callback, asyncState);
        }
        
        /// <summary>
        /// Any fault from the asynchronous GetItem is thrown from this call, not from BeginGetItem.
        /// </summary>
        public LisEntry EndGetItem(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((LisEntry)(results[0]));
        }
        
        /// <summary>
        /// Same request and result shape as GetItem under a different operation name; the proxy
        /// does nothing else differently.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetItem2", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LisEntry GetItem2(string userId, string password, int itemId) {
            object[] results = this.Invoke("GetItem2", new object[] {
                        userId,
                        password,
                        itemId});
            return ((LisEntry)(results[0]));
        }
        
        public System.IAsyncResult BeginGetItem2(string userId, string password, int itemId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetItem2", new object[] {
                        userId,
                        password,
                        itemId}, callback, asyncState);
        }
        
        /// <summary>
        /// Pair only with BeginGetItem2.
        /// </summary>
        public LisEntry EndGetItem2(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((LisEntry)(results[0]));
        }
        
        /// <summary>
        /// Void operations have no result element to read, so their response wrapper is only
        /// checked for a fault.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/DeleteItem", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void DeleteItem(string userId, string password, int itemId) {
            // The result array from Invoke is discarded. Failure is reported only by throwing, so
            // a normal return means the service sent a non-fault reply.
            this.Invoke("DeleteItem", new object[] {
                        userId,
                        password,
                        itemId});
        }
        
        /// <summary>
        /// Completion of the delete can only be confirmed by passing the returned IAsyncResult to
        /// EndDeleteItem.
        /// </summary>
        public System.IAsyncResult BeginDeleteItem(string userId, string password, int itemId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteItem", new object[] {
                        userId,
                        password,
                        itemId}, callback, asyncState);
        }
        
        /// <summary>
        /// Calling this is the only way to learn whether the asynchronous delete failed, since any
        /// fault is held until EndInvoke.
        /// </summary>
        public void EndDeleteItem(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/UpdateItem", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void UpdateItem(string userId, string password, LisEntry entry) {
            // The whole LisEntry is serialized, including its arrays and nested links. Value-type
            // fields such as ItemPopularity and the dates are always written even at their
            // defaults, while null strings and arrays are left out of the message.
            this.Invoke("UpdateItem", new object[] {
                        userId,
                        password,
                        entry});
        }
        
        public System.IAsyncResult BeginUpdateItem(string userId, string password, LisEntry entry, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateItem", new object[] {
                        userId,
                        password,
                        entry}, callback, asyncState);
        }
        
        /// <summary>
        /// Must still be called after BeginUpdateItem so that a fault or transport error is
        /// observed rather than lost.
        /// </summary>
        public void EndUpdateItem(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/AddItem", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void AddItem(string userId, string password, LisEntry entry) {
            // Sends the same entry shape as UpdateItem under a different SOAPAction. The proxy
            // neither sets nor checks ItemId, so whatever the caller put there is sent.
            this.Invoke("AddItem", new object[] {
                        userId,
                        password,
                        entry});
        }
        
        public System.IAsyncResult BeginAddItem(string userId, string password, LisEntry entry, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddItem", new object[] {
                        userId,
                        password,
                        entry}, callback, asyncState);
        }
        
        /// <summary>
        /// As with the other void End methods, this returns nothing but still rethrows any error
        /// from the asynchronous add.
        /// </summary>
        public void EndAddItem(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/IsEntryInDatabase", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool IsEntryInDatabase(string userId, string password, int itemId) {
            // The bool comes back as the first result element and is unboxed by the cast on the
            // next line.
            object[] results = this.Invoke("IsEntryInDatabase", new object[] {
                        userId,
                        password,
                        itemId});
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginIsEntryInDatabase(string userId, string password, int itemId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("IsEntryInDatabase", new object[] {
                        userId,
                        password,
                        itemId}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes results[0] the same way as the blocking form, after EndInvoke has waited for
        /// completion.
        /// </summary>
        public bool EndIsEntryInDatabase(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/UpdateLisUsers", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void UpdateLisUsers(string userId, string password, LisUser[] lisUsers) {
            // The array is written as a wrapper element with one LisUser child per item, in array
            // order. Each child carries its Password field and a nested BelongsTo group element.
            this.Invoke("UpdateLisUsers", new object[] {
                        userId,
                        password,
                        lisUsers});
        }
        
        /// <summary>
        /// The lisUsers array is serialized when the request is sent, so changing the array before
        /// EndUpdateLisUsers returns risks sending altered data.
        /// </summary>
        public System.IAsyncResult BeginUpdateLisUsers(string userId, string password, LisUser[] lisUsers, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateLisUsers", new object[] {
                        userId,
                        password,
                        lisUsers}, callback, asyncState);
        }
        
        public void EndUpdateLisUsers(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/UpdateLisWebUsers", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void UpdateLisWebUsers(string userId, string password, LisUser[] lisUsers) {
            // Same argument shape as UpdateLisUsers; only the operation name and SOAPAction
            // differ.
            this.Invoke("UpdateLisWebUsers", new object[] {
                        userId,
                        password,
                        lisUsers});
        }
        
        public System.IAsyncResult BeginUpdateLisWebUsers(string userId, string password, LisUser[] lisUsers, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateLisWebUsers", new object[] {
                        userId,
                        password,
                        lisUsers}, callback, asyncState);
        }
        
        public void EndUpdateLisWebUsers(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetWebReferences", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public WebReference[] GetWebReferences(string userId, string password, int startAt, int endAt) {
            // startAt and endAt are passed through unchanged. The proxy does not check that
            // startAt is below endAt or that either is non-negative, so the service decides what a
            // pair such as 0 and 49 returns.
            object[] results = this.Invoke("GetWebReferences", new object[] {
                        userId,
                        password,
                        startAt,
                        endAt});
            return ((WebReference[])(results[0]));
        }
        
        /// <summary>
        /// Takes the same four values in the same order as GetWebReferences, followed by the
        /// callback and state.
        /// </summary>
        public System.IAsyncResult BeginGetWebReferences(string userId, string password, int startAt, int endAt, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetWebReferences", new object[] {
                        userId,
                        password,
                        startAt,
                        endAt}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the WebReference array from results[0], which is null when the reply has no
        /// result element.
        /// </summary>
        public WebReference[] EndGetWebReferences(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((WebReference[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetWebUsers", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LisUser[] GetWebUsers(string userId, string password) {
            // Same two-credential request as GetBasicItemList, returning LisUser items that each
            // include a nested group.
            object[] results = this.Invoke("GetWebUsers", new object[] {
                        userId,
                        password});
            return ((LisUser[])(results[0]));
        }
        
        public System.IAsyncResult BeginGetWebUsers(string userId, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetWebUsers", new object[] {
                        userId,
                        password}, callback, asyncState);
        }
        
        public LisUser[] EndGetWebUsers(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((LisUser[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetMaintenanceUsers", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LisUser[] GetMaintenanceUsers(string userId, string password) {
            // Returns the same LisUser layout as GetWebUsers under a different operation name.
            object[] results = this.Invoke("GetMaintenanceUsers", new object[] {
                        userId,
                        password});
            return ((LisUser[])(results[0]));
        }
        
        public System.IAsyncResult BeginGetMaintenanceUsers(string userId, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetMaintenanceUsers", new object[] {
                        userId,
                        password}, callback, asyncState);
        }
        
        public LisUser[] EndGetMaintenanceUsers(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((LisUser[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetGroupList", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LisGroup[] GetGroupList(string userId, string password) {
            // Returns LisGroup items with their display flags, the same type AddUpdateGroupList
            // and CleanGroupList send.
            object[] results = this.Invoke("GetGroupList", new object[] {
                        userId,
                        password});
            return ((LisGroup[])(results[0]));
        }
        
        public System.IAsyncResult BeginGetGroupList(string userId, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetGroupList", new object[] {
                        userId,
                        password}, callback, asyncState);
        }
        
        public LisGroup[] EndGetGroupList(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((LisGroup[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/GetGroupHideList", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public LisHide[] GetGroupHideList(string userId, string password) {
            // Returns LisHide pairs, the same type UpdateHides sends back.
            object[] results = this.Invoke("GetGroupHideList", new object[] {
                        userId,
                        password});
            return ((LisHide[])(results[0]));
        }
        
        public System.IAsyncResult BeginGetGroupHideList(string userId, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetGroupHideList", new object[] {
                        userId,
                        password}, callback, asyncState);
        }
        
        public LisHide[] EndGetGroupHideList(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((LisHide[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/AddUpdateGroupList", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void AddUpdateGroupList(string userId, string password, LisGroup[] newGroups) {
            // The newGroups array is sent as one wrapper element with a LisGroup child per entry;
            // the proxy does not remove duplicate GroupId values.
            this.Invoke("AddUpdateGroupList", new object[] {
                        userId,
                        password,
                        newGroups});
        }
        
        public System.IAsyncResult BeginAddUpdateGroupList(string userId, string password, LisGroup[] newGroups, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddUpdateGroupList", new object[] {
                        userId,
                        password,
                        newGroups}, callback, asyncState);
        }
        
        public void EndAddUpdateGroupList(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/CleanGroupList", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void CleanGroupList(string userId, string password, LisGroup[] newGroups) {
            // Takes the same LisGroup array type as AddUpdateGroupList and sends it unchanged, so
            // the only thing separating the two calls on the wire is the operation name and
            // SOAPAction.
            this.Invoke("CleanGroupList", new object[] {
                        userId,
                        password,
                        newGroups});
        }
        
        public System.IAsyncResult BeginCleanGroupList(string userId, string password, LisGroup[] newGroups, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("CleanGroupList", new object[] {
                        userId,
                        password,
                        newGroups}, callback, asyncState);
        }
        
        public void EndCleanGroupList(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/UpdateHides", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void UpdateHides(string userId, string password, LisHide[] newHides) {
            // Each LisHide in newHides is written as an ItemId and GroupId pair inside the array
            // wrapper.
            this.Invoke("UpdateHides", new object[] {
                        userId,
                        password,
                        newHides});
        }
        
        public System.IAsyncResult BeginUpdateHides(string userId, string password, LisHide[] newHides, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateHides", new object[] {
                        userId,
                        password,
                        newHides}, callback, asyncState);
        }
        
        public void EndUpdateHides(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/HasGroups", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool HasGroups(string userId, string password) {
            // Takes only the credentials and unboxes the single bool result.
            object[] results = this.Invoke("HasGroups", new object[] {
                        userId,
                        password});
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginHasGroups(string userId, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("HasGroups", new object[] {
                        userId,
                        password}, callback, asyncState);
        }
        
        public bool EndHasGroups(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/TestIdAndPassword", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool TestIdAndPassword(string userId, string password) {
            // Returns the service's answer as a bool. A false reply and a thrown fault are
            // different outcomes, so callers handle both.
            object[] results = this.Invoke("TestIdAndPassword", new object[] {
                        userId,
                        password});
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginTestIdAndPassword(string userId, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("TestIdAndPassword", new object[] {
                        userId,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Rethrows any error from the asynchronous check instead of returning false.
        /// </summary>
        public bool EndTestIdAndPassword(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.quadevik.com/IsDatabaseSynchronisable", RequestNamespace="http://www.quadevik.com", ResponseNamespace="http://www.quadevik.com", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool IsDatabaseSynchronisable() {
            // This operation sends no credentials: it passes an empty argument array, so its
            // request wrapper has no child elements.
            object[] results = this.Invoke("IsDatabaseSynchronisable", new object[0]);
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginIsDatabaseSynchronisable(System.AsyncCallback callback, object asyncState) {
            // The non-blocking form also passes an empty argument array, followed only by the
            // callback and state.
            return this.BeginInvoke("IsDatabaseSynchronisable", new object[0], callback, asyncState);
        }
        
        public bool EndIsDatabaseSynchronisable(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
    }
    
    /// <summary>
    /// XmlSerializer writes public fields as elements, in declaration order, under this namespace,
    /// so renaming a field changes its element name in the message. The type pairs an item id with
    /// a change time for the two list operations.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.quadevik.com")]
    public class BasicItemData {
        
        public int ItemId;
        
        /// <summary>
        /// DateTime is written in XML date-time form, and the value's Kind decides whether a time
        /// zone marker is included.
        /// </summary>
        public System.DateTime WhenLastChanged;
    }
    
    /// <summary>
    /// Pairs an integer item id with a string group id. GetGroupHideList returns arrays of this
    /// type and UpdateHides sends them.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.quadevik.com")]
    public class LisHide {
        
        public int ItemId;
        
        public string GroupId;
    }
    
    /// <summary>
    /// Items returned by GetWebReferences. Url and ItemTitle are omitted when null, while ItemId
    /// and SequenceNumber are always written.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.quadevik.com")]
    public class WebReference {
        
        public string Url;
        
        public int ItemId;
        
        public string ItemTitle;
        
        public int SequenceNumber;
    }
    
    /// <summary>
    /// The four bool flags are always written because value-type fields here have no omission rule,
    /// while GroupId and GroupDescription are left out when null.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.quadevik.com")]
    public class LisGroup {
        
        public string GroupId;
        
        public string GroupDescription;
        
        public bool ShowMore;
        
        public bool ShowSoftKeys;
        
        public bool ShowLogin;
        
        public bool ShowChangePassword;
    }
    
    /// <summary>
    /// Sent in the UpdateLisUsers and UpdateLisWebUsers arrays and returned by GetWebUsers and
    /// GetMaintenanceUsers. Password travels as a string field inside the message body.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.quadevik.com")]
    public class LisUser {
        
        public string UserId;
        
        public string Password;
        
        /// <summary>
        /// Written as a nested LisGroup child element with all of that group's fields; a null value
        /// leaves the element out.
        /// </summary>
        public LisGroup BelongsTo;
    }
    
    /// <summary>
    /// Serialized as the items of LisEntry.Links, with each public field written as a child
    /// element.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.quadevik.com")]
    public class LisLink {
        
        public int LinkId;
        
        public bool WebLink;
        
        public int SequenceNumber;
        
        public string Address;
        
        public string AddressDescription;
    }
    
    /// <summary>
    /// Full record exchanged by GetItem, GetItem2, UpdateItem and AddItem.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.quadevik.com")]
    public class LisEntry {
        
        public int ItemId;
        
        public string ItemTitle;
        
        public string ItemRef;
        
        public string ItemText;
        
        public string SearchTerms;
        
        public System.DateTime WhenAdded;
        
        public System.DateTime WhenLastChanged;
        
        public string ModifiedBy;
        
        /// <summary>
        /// IsNullable=true makes a null ReviewDate go out as an element marked xsi:nil instead of
        /// being dropped, and a nil element reads back as null. WhenAdded and WhenLastChanged,
        /// being non-nullable, are always present.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public System.Nullable<System.DateTime> ReviewDate;
        
        public int ItemPopularity;
        
        public bool RequiresPTags;
        
        public string SearchTextOnly;
        
        /// <summary>
        /// String arrays serialize as a wrapper element with one string child per entry. Null drops
        /// the wrapper while an empty array writes an empty one, and the two read back as null and
        /// as a zero-length array respectively.
        /// </summary>
        public string[] IndexEntries;
        
        /// <summary>
        /// Each LisLink becomes a child of a Links wrapper, following the same null and empty rules
        /// as the string arrays.
        /// </summary>
        public LisLink[] Links;
        
        public string[] ExcludedGroups;
    }
}
