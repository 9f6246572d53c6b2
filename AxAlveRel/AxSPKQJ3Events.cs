/*
 * Relays the three callbacks declared by its base type to an AxSPKQJ3 instance. For each callback,
 * the multicaster packs the arguments into an event-data object and passes it, with the parent as
 * sender, to the parent's matching RaiseOn method. Only the input callback returns data, by
 * reading the object's fields back after the raise.
 */
namespace AxAlveRel {
    
    
    public class __SPKQJ3_InputEventReEvent {
        
        public string strNote;
        
        /// <summary>
        /// Handlers may overwrite this field and sTxt, because InputEventRe copies both back to its
        /// caller's ref parameters after the raise.
        /// </summary>
        public short respond;
        
        public string sTxt;
        
        public __SPKQJ3_InputEventReEvent(string strNote, short respond, string sTxt) {
            this.strNote = strNote;
            this.respond = respond;
            this.sTxt = sTxt;
        }
    }
    
    public class __SPKQJ3_ProgressEventEvent {
        
        public string strNote;
        
        public int nCount;
        
        public int allCount;
        
        public __SPKQJ3_ProgressEventEvent(string strNote, int nCount, int allCount) {
            this.strNote = strNote;
            this.nCount = nCount;
            this.allCount = allCount;
        }
    }
    
    public class __SPKQJ3_SendACKEventEvent {
        
        public int send_Id;
        
        public int errId;
        
        public __SPKQJ3_SendACKEventEvent(int send_Id, int errId) {
            this.send_Id = send_Id;
            this.errId = errId;
        }
    }
    
    /// <summary>
    /// ClassInterfaceType.None stops COM interop from generating a class interface, so COM sees the
    /// class only through the interfaces it implements.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxSPKQJ3EventMulticaster : AlveRel.__SELNERA {
        
        /// <summary>
        /// Set once in the constructor; it receives every raised event and is also passed as the
        /// sender.
        /// </summary>
        private AxSPKQJ3 parent;
        
        public AxSPKQJ3EventMulticaster(AxSPKQJ3 parent) {
            this.parent = parent;
        }
        
        public virtual void InputEventRe(string strNote, ref short respond, ref string sTxt) {
            __SPKQJ3_InputEventReEvent e = new __SPKQJ3_InputEventReEvent(strNote, respond, sTxt);
            this.parent.RaiseOnInputEventRe(this.parent, e);
            // Copying back after the raise lets a handler's new respond or sTxt reach the caller;
            // without it, handler replies would be lost.
            respond = e.respond;
            sTxt = e.sTxt;
        }
        
        public virtual void ProgressEvent(string strNote, int nCount, int allCount) {
            __SPKQJ3_ProgressEventEvent e = new __SPKQJ3_ProgressEventEvent(strNote, nCount, allCount);
            this.parent.RaiseOnProgressEvent(this.parent, e);
        }
        
        public virtual void SendACKEvent(int send_Id, int errId) {
            __SPKQJ3_SendACKEventEvent e = new __SPKQJ3_SendACKEventEvent(send_Id, errId);
            this.parent.RaiseOnSendACKEvent(this.parent, e);
        }
    }
    
    /// <summary>
    /// Handlers reply to the input event by assigning to the fields of e.
    /// </summary>
    public delegate void __SPKQJ3_InputEventReEventHandler(object sender, __SPKQJ3_InputEventReEvent e);
    
    public delegate void __SPKQJ3_ProgressEventEventHandler(object sender, __SPKQJ3_ProgressEventEvent e);
    
    public delegate void __SPKQJ3_SendACKEventEventHandler(object sender, __SPKQJ3_SendACKEventEvent e);
}
