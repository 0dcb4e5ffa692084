/*
 * Hosts a text-editing COM control in a Windows Forms AxHost. It passes a few properties and
 * methods through to the control's dispatch interface, and it turns the control's COM events into
 * .NET events. AttachInterfaces fills the shared ocx field. On Windows it takes the object AxHost
 * made; elsewhere it creates one by ProgId. Every forwarding member throws
 * InvalidActiveXStateException while ocx is null. CreateSink connects an
 * AxTXTextControlEventMulticaster to the control's event interface. Each multicaster method builds
 * an empty argument object and calls the matching internal RaiseOn method, which invokes an event
 * or a private delegate field if one is set.
 */
namespace AxTx4oleLib {
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    
    
    [System.Windows.Forms.AxHost.ClsidAttribute("{a20f2c61-1a3b-4275-88ba-270ca4ba3593}")]
    [DesignTimeVisible(true)]
    [DefaultEvent("Change")]
    public partial class AxTXTextControl : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// The control's dispatch interface, which every property and method below forwards to. It
        /// stays null until AttachInterfaces succeeds, and it also stays null when the creation or
        /// cast there throws, because that exception is swallowed. Each member tests it first, so a
        /// missing control shows up as InvalidActiveXStateException naming the member rather than
        /// as a NullReferenceException.
        /// </summary>
        private Tx4oleLib._DTX4OLE ocx;
        
        /// <summary>
        /// Sink object handed to the connection point; it keeps this wrapper as its parent and
        /// routes each COM event back through one RaiseOn method. CreateSink assigns it before the
        /// cookie is made, so it can be non-null even when connecting fails.
        /// </summary>
        private AxTXTextControlEventMulticaster eventMulticaster;
        
        /// <summary>
        /// Live connection between the control's _DTX4OLEEvents source and the multicaster. It
        /// stays null when CreateSink never ran or when the ConnectionPointCookie constructor
        /// threw. DetachSink then calls Disconnect on null, and the exception this raises is caught
        /// there.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// From here down to xmlNotWellFormedHandler, each field holds the listeners that one of
        /// the later RaiseOn methods invokes. A field left null makes its raise method do nothing.
        /// The types are the handler delegates declared after this class, or plain EventHandler
        /// where the multicaster passes a bare EventArgs.
        /// </summary>
        private _DTX4OLEEvents_ObjectRightClickedEventHandler objectRightClickedHandler;
        
        private _DTX4OLEEvents_TextFrameActivatedEventHandler textFrameActivatedHandler;
        
        private _DTX4OLEEvents_TextFrameDeactivatedEventHandler textFrameDeactivatedHandler;
        
        /// <summary>
        /// A plain EventHandler, because PageChanged on the multicaster sends a new EventArgs and
        /// not one of the typed event classes.
        /// </summary>
        private System.EventHandler pageChangedHandler;
        
        /// <summary>
        /// Also a plain EventHandler; the multicaster's SectionChanged passes a bare EventArgs.
        /// </summary>
        private System.EventHandler sectionChangedHandler;
        
        private _DTX4OLEEvents_SpellCheckTextEventHandler spellCheckTextHandler;
        
        private _DTX4OLEEvents_ContextMenuOpeningEventHandler contextMenuOpeningHandler;
        
        private _DTX4OLEEvents_ObjectSetDataEventHandler objectSetDataHandler;
        
        private _DTX4OLEEvents_ObjectGethWndEventHandler objectGethWndHandler;
        
        private _DTX4OLEEvents_ObjectScrollOutEventHandler objectScrollOutHandler;
        
        /// <summary>
        /// A plain EventHandler filled by RaiseOnAutoLink; the COM AutoLink event brings no typed
        /// argument class.
        /// </summary>
        private System.EventHandler autoLinkHandler;
        
        private _DTX4OLEEvents_FieldEnteredEventHandler fieldEnteredHandler;
        
        private _DTX4OLEEvents_FieldLeftEventHandler fieldLeftHandler;
        
        /// <summary>
        /// The horizontal and vertical expand events each get their own field, so listening to one
        /// does not deliver the other.
        /// </summary>
        private System.EventHandler hExpandHandler;
        
        private System.EventHandler vExpandHandler;
        
        private System.EventHandler zoomedHandler;
        
        private System.EventHandler charFormatChangeHandler;
        
        private System.EventHandler pageFormatChangeHandler;
        
        private System.EventHandler paragraphChangeHandler;
        
        private System.EventHandler paragraphFormatChangeHandler;
        
        /// <summary>
        /// The five caret fields are separate: CaretOut and each of the four directional events
        /// reach only their own field, and none calls the others.
        /// </summary>
        private System.EventHandler caretOutHandler;
        
        private System.EventHandler caretOutLeftHandler;
        
        private System.EventHandler caretOutTopHandler;
        
        private System.EventHandler caretOutRightHandler;
        
        private System.EventHandler caretOutBottomHandler;
        
        private System.EventHandler autoScrollHandler;
        
        private System.EventHandler keyStateChangeHandler;
        
        /// <summary>
        /// Typed with the view-click delegate, so only methods that take
        /// _DTX4OLEEvents_ViewClickedEvent can be stored here.
        /// </summary>
        private _DTX4OLEEvents_ViewClickedEventHandler viewClickedHandler;
        
        private _DTX4OLEEvents_ViewWordDblClickedEventHandler viewWordDblClickedHandler;
        
        private _DTX4OLEEvents_TableCreatedEventHandler tableCreatedHandler;
        
        private _DTX4OLEEvents_TableDeletedEventHandler tableDeletedHandler;
        
        private _DTX4OLEEvents_HeaderFooterActivatedEventHandler headerFooterActivatedHandler;
        
        private _DTX4OLEEvents_HeaderFooterDeactivatedEventHandler headerFooterDeactivatedHandler;
        
        private _DTX4OLEEvents_FieldLinkClickedEventHandler fieldLinkClickedHandler;
        
        private System.EventHandler styleListChangedHandler;
        
        /// <summary>
        /// Carries an Event suffix to match RaiseOnStyleChangedEvent, which the multicaster's
        /// StyleChanged method calls.
        /// </summary>
        private System.EventHandler styleChangedEventHandler;
        
        private System.EventHandler tableFormatChangedHandler;
        
        /// <summary>
        /// Listener field for the not-well-formed XML event. It is separate from XMLInvalid, which
        /// RaiseOnXMLInvalid raises through an event rather than through a field.
        /// </summary>
        private _DTX4OLEEvents_XMLNotWellFormedEventHandler xmlNotWellFormedHandler;
        
        /// <summary>
        /// The class id is made here: the control's registered one is not in this repository.
        /// Where there is no ActiveX (see NoActiveX) the control is made at once, and its events are
        /// not connected: Mono's ConnectionPointCookie throws from its constructor and again from its
        /// finalizer, which ends the process.
        /// </summary>
        public AxTXTextControl() : 
                base("a20f2c61-1a3b-4275-88ba-270ca4ba3593") {
            // On Windows the constructor does nothing more. AxHost creates the control from the
            // class id string passed to base, and then calls AttachInterfaces and CreateSink
            // itself.
            if (NoActiveX) {
                // AttachInterfaces checks NoActiveX again and builds ocx through CreateObject. If
                // that throws, ocx stays null and the constructor still returns normally, so the
                // failure surfaces only on the first property or method call.
                this.AttachInterfaces();
            }
        }
        
        /// <summary>
        /// Mono's AxHost makes no ActiveX off Windows: its CreateHandle throws NotSupportedException,
        /// OnHandleCreated and SetVisibleCore throw NotImplementedException, EndInit does nothing and
        /// GetOcx stays null.
        /// </summary>
        private static bool NoActiveX {
            get {
                // Read on every access with no caching, so each caller of NoActiveX queries
                // Environment.OSVersion again.
                System.PlatformID platform = System.Environment.OSVersion.Platform;
                // True for Unix, for MacOSX, and for the platform value 128, which is compared as
                // a raw int rather than by enum name; every Windows platform value falls through
                // to false.
                return ((platform == System.PlatformID.Unix) || (platform == System.PlatformID.MacOSX) || ((int)(platform) == 128));
            }
        }
        
        /// <summary>
        /// Where there is no ActiveX, the control is the class whose ProgId is this, made by
        /// Microsoft.VisualBasic's CreateObject from the assemblies beside the program.
        /// </summary>
        private const string ProgId = "Tx4oleLib.TXTextControl";
        
        /// <summary>
        /// Hidden keeps the Windows Forms designer from writing this property into generated form
        /// code, so designer serialization never reads it.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string RTFSelText {
            get {
                // A null ocx means the control was never attached, or attaching failed. The
                // exception records the property name and that a get was tried.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RTFSelText", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The value comes straight from the COM property; the wrapper neither caches nor
                // converts it.
                return this.ocx.RTFSelText;
            }
            set {
                // Same guard for the setter, reported as a property set so the exception tells the
                // two directions apart.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RTFSelText", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The string goes to the control as given; any parsing or rejection of malformed
                // RTF happens inside the control.
                this.ocx.RTFSelText = value;
            }
        }
        
        /// <summary>
        /// Hidden from designer serialization like RTFSelText; the int passes through in both
        /// directions with no range check here.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int ImageSaveMode {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ImageSaveMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returns whatever int the control reports; no mapping to named values is done in
                // this wrapper.
                return this.ocx.ImageSaveMode;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ImageSaveMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Any int is forwarded. Values outside what the control accepts are dealt with by
                // the control, not rejected here.
                this.ocx.ImageSaveMode = value;
            }
        }
        
        /// <summary>
        /// The interface exposes this as a property that takes a parameter, which C# reaches
        /// through get_ and set_ methods. This pair forwards both with the same
        /// LoadSaveAttributeConstants selector.
        /// </summary>
        public virtual object get_LoadSaveAttribute(Tx4oleLib.LoadSaveAttributeConstants attribute) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("get_LoadSaveAttribute", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The result is boxed as object, so callers must cast it to the type the chosen
            // attribute yields.
            return this.ocx.get_LoadSaveAttribute(attribute);
        }
        
        /// <summary>
        /// param0 is the new value for the chosen attribute; like the getter, it travels as object
        /// with no type check here.
        /// </summary>
        public virtual void set_LoadSaveAttribute(Tx4oleLib.LoadSaveAttributeConstants attribute, object param0) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("set_LoadSaveAttribute", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.set_LoadSaveAttribute(attribute, param0);
        }
        
        /// <summary>
        /// Overload without the option argument. The interface's Save takes four arguments, so this
        /// overload supplies the fourth through reflection.
        /// </summary>
        public virtual void Save(string fileName, object offset, object format) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Save", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object[] args;
            // The method is looked up by name on the interface type, not on the runtime object, so
            // the four-parameter signature declared there is what gets called.
            System.Type type = typeof(Tx4oleLib._DTX4OLE);
            System.Reflection.MethodInfo method = type.GetMethod("Save");
            // Missing.Value in the last slot is passed to COM as an omitted optional argument,
            // leaving the control to use its own default option.
            args = new object[] {
                    fileName,
                    offset,
                    format,
                    System.Reflection.Missing.Value};
            // Reflection wraps any exception the control throws in TargetInvocationException. The
            // four-argument overload below instead lets such exceptions propagate directly, so
            // callers catching errors must handle both shapes.
            method.Invoke(this.ocx, args);
        }
        
        /// <summary>
        /// Full form of Save: all four arguments are passed straight through by an early-bound
        /// interface call.
        /// </summary>
        public virtual void Save(string fileName, object offset, object format, object option) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Save", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Save(fileName, offset, format, option);
        }
        
        /// <summary>
        /// Returns the control's result as object; format and option are forwarded unchanged, and
        /// the type of the result depends on the control.
        /// </summary>
        public virtual object SaveToMemory(object format, object option) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SaveToMemory", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SaveToMemory(format, option);
        }
        
        /// <summary>
        /// AxHost calls this once the control exists, to hook up event delivery.
        /// </summary>
        protected override void CreateSink() {
            try {
                // Must come first, because the cookie constructor needs the sink object to
                // register with the control's connection point.
                this.eventMulticaster = new AxTXTextControlEventMulticaster(this);
                // Connects the multicaster to the control's _DTX4OLEEvents source. If this throws,
                // for example because ocx is null, the catch below drops the exception, cookie
                // stays null, and no COM event reaches the wrapper.
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(Tx4oleLib._DTX4OLEEvents));
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// AxHost calls this when tearing the control down, to end event delivery.
        /// </summary>
        protected override void DetachSink() {
            try {
                // Disconnect stops the control from calling the multicaster. A null cookie raises
                // NullReferenceException here, which the catch swallows, so detaching without a
                // live connection is harmless.
                this.cookie.Disconnect();
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// Sets ocx, which every forwarding member depends on.
        /// </summary>
        protected override void AttachInterfaces() {
            try {
                // Uses the same platform test as the constructor and CreateHandle, so all three
                // agree on which creation path applies.
                if (NoActiveX) {
                    // Creates the object by ProgId. The empty server name makes CreateObject
                    // create it on the local machine, and the cast fails unless the result
                    // implements _DTX4OLE.
                    this.ocx = ((Tx4oleLib._DTX4OLE)(Microsoft.VisualBasic.Interaction.CreateObject(ProgId, "")));
                }
                else {
                    // On Windows, GetOcx returns the object AxHost already created from the class
                    // id; the cast exposes it through the typed interface.
                    this.ocx = ((Tx4oleLib._DTX4OLE)(this.GetOcx()));
                }
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// With no ActiveX the host keeps no window of its own: Mono's AxHost.CreateHandle would
        /// throw, and so would OnHandleCreated after a window is made.
        /// </summary>
        protected override void CreateHandle() {
            // Returns without creating a window, so IsHandleCreated stays false and AxHost's own
            // handle logic never runs on these platforms.
            if (NoActiveX) {
                return;
            }
            // On Windows the base call creates the window, and AxHost builds and attaches the
            // control as part of that.
            base.CreateHandle();
        }
        
        /// <summary>
        /// The multicaster calls each RaiseOn method with the wrapper as sender. Listeners run
        /// synchronously on the thread that delivered the COM event, so an exception thrown by a
        /// listener propagates back into that event call.
        /// </summary>
        internal void RaiseOnXMLInvalid(object sender, _DTX4OLEEvents_XMLInvalidEvent e) {
            // Nothing happens when no listener is attached, so an XMLInvalid event from the
            // control is simply dropped.
            if ((this.XMLInvalid != null)) {
                this.XMLInvalid(sender, e);
            }
        }
        
        /// <summary>
        /// Change is the DefaultEvent named in the class attributes, so double-clicking the control
        /// in the designer adds a handler that runs through this method.
        /// </summary>
        internal void RaiseOnChange(object sender, System.EventArgs e) {
            if ((this.Change != null)) {
                this.Change(sender, e);
            }
        }
        
        /// <summary>
        /// Double-click arrives as a bare EventArgs; the event carries no click position.
        /// </summary>
        internal void RaiseOnDblClick(object sender, System.EventArgs e) {
            if ((this.DblClick != null)) {
                this.DblClick(sender, e);
            }
        }
        
        /// <summary>
        /// Horizontal scroll notification with an empty EventArgs; listeners must ask the control
        /// for the new position.
        /// </summary>
        internal void RaiseOnHScroll(object sender, System.EventArgs e) {
            if ((this.HScroll != null)) {
                this.HScroll(sender, e);
            }
        }
        
        /// <summary>
        /// Vertical counterpart of RaiseOnHScroll, again with no scroll data in the argument.
        /// </summary>
        internal void RaiseOnVScroll(object sender, System.EventArgs e) {
            if ((this.VScroll != null)) {
                this.VScroll(sender, e);
            }
        }
        
        /// <summary>
        /// Raised for each PosChange from the control; listeners get only the sender and an empty
        /// EventArgs.
        /// </summary>
        internal void RaiseOnPosChange(object sender, System.EventArgs e) {
            if ((this.PosChange != null)) {
                this.PosChange(sender, e);
            }
        }
        
        /// <summary>
        /// Raises MoveEvent, not Move, because Control already has a Move member; the multicaster's
        /// Move method is what calls this.
        /// </summary>
        internal void RaiseOnMoveEvent(object sender, System.EventArgs e) {
            if ((this.MoveEvent != null)) {
                this.MoveEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Raises SizeEvent for the control's Size notification, keeping it separate from Control's
        /// own resize events.
        /// </summary>
        internal void RaiseOnSizeEvent(object sender, System.EventArgs e) {
            if ((this.SizeEvent != null)) {
                this.SizeEvent(sender, e);
            }
        }
        
        /// <summary>
        /// KeyDownEvent carries the typed key-down class, which holds no key data, so it is not a
        /// replacement for Control.KeyDown.
        /// </summary>
        internal void RaiseOnKeyDownEvent(object sender, _DTX4OLEEvents_KeyDownEvent e) {
            if ((this.KeyDownEvent != null)) {
                this.KeyDownEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Key-press counterpart; the argument object is new and empty for every call.
        /// </summary>
        internal void RaiseOnKeyPressEvent(object sender, _DTX4OLEEvents_KeyPressEvent e) {
            if ((this.KeyPressEvent != null)) {
                this.KeyPressEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Key-up counterpart, raised once for each KeyUp from the control.
        /// </summary>
        internal void RaiseOnKeyUpEvent(object sender, _DTX4OLEEvents_KeyUpEvent e) {
            if ((this.KeyUpEvent != null)) {
                this.KeyUpEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Mouse-down from the control; no button or coordinates reach the listener through the
        /// argument.
        /// </summary>
        internal void RaiseOnMouseDownEvent(object sender, _DTX4OLEEvents_MouseDownEvent e) {
            if ((this.MouseDownEvent != null)) {
                this.MouseDownEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Called for every mouse move the control reports, so a listener here can run very often
        /// while the pointer moves.
        /// </summary>
        internal void RaiseOnMouseMoveEvent(object sender, _DTX4OLEEvents_MouseMoveEvent e) {
            if ((this.MouseMoveEvent != null)) {
                this.MouseMoveEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Mouse-up counterpart of RaiseOnMouseDownEvent.
        /// </summary>
        internal void RaiseOnMouseUpEvent(object sender, _DTX4OLEEvents_MouseUpEvent e) {
            if ((this.MouseUpEvent != null)) {
                this.MouseUpEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Field change notification with an empty typed argument; the changed field has to be
        /// looked up on the control.
        /// </summary>
        internal void RaiseOnFieldChanged(object sender, _DTX4OLEEvents_FieldChangedEvent e) {
            if ((this.FieldChanged != null)) {
                this.FieldChanged(sender, e);
            }
        }
        
        /// <summary>
        /// Single click on a field; FieldDblClicked below is a separate event, and neither one
        /// raises the other.
        /// </summary>
        internal void RaiseOnFieldClicked(object sender, _DTX4OLEEvents_FieldClickedEvent e) {
            if ((this.FieldClicked != null)) {
                this.FieldClicked(sender, e);
            }
        }
        
        /// <summary>
        /// Raised when the control reports a new field.
        /// </summary>
        internal void RaiseOnFieldCreated(object sender, _DTX4OLEEvents_FieldCreatedEvent e) {
            if ((this.FieldCreated != null)) {
                this.FieldCreated(sender, e);
            }
        }
        
        /// <summary>
        /// Field double-click, kept apart from the plain DblClick event above.
        /// </summary>
        internal void RaiseOnFieldDblClicked(object sender, _DTX4OLEEvents_FieldDblClickedEvent e) {
            if ((this.FieldDblClicked != null)) {
                this.FieldDblClicked(sender, e);
            }
        }
        
        /// <summary>
        /// Raised when the control reports a deleted field.
        /// </summary>
        internal void RaiseOnFieldDeleted(object sender, _DTX4OLEEvents_FieldDeletedEvent e) {
            if ((this.FieldDeleted != null)) {
                this.FieldDeleted(sender, e);
            }
        }
        
        /// <summary>
        /// Field cursor notification, passed on with an empty typed argument.
        /// </summary>
        internal void RaiseOnFieldSetCursor(object sender, _DTX4OLEEvents_FieldSetCursorEvent e) {
            if ((this.FieldSetCursor != null)) {
                this.FieldSetCursor(sender, e);
            }
        }
        
        /// <summary>
        /// Object click; right clicks go through RaiseOnObjectRightClicked and its private field
        /// instead.
        /// </summary>
        internal void RaiseOnObjectClicked(object sender, _DTX4OLEEvents_ObjectClickedEvent e) {
            if ((this.ObjectClicked != null)) {
                this.ObjectClicked(sender, e);
            }
        }
        
        /// <summary>
        /// Object moved notification with no position data in the argument.
        /// </summary>
        internal void RaiseOnObjectMoved(object sender, _DTX4OLEEvents_ObjectMovedEvent e) {
            if ((this.ObjectMoved != null)) {
                this.ObjectMoved(sender, e);
            }
        }
        
        /// <summary>
        /// Object resized notification; the new size is not in the argument.
        /// </summary>
        internal void RaiseOnObjectSized(object sender, _DTX4OLEEvents_ObjectSizedEvent e) {
            if ((this.ObjectSized != null)) {
                this.ObjectSized(sender, e);
            }
        }
        
        /// <summary>
        /// Raises ClickEvent, named apart from Control.Click; the multicaster's Click method calls
        /// it with an empty EventArgs.
        /// </summary>
        internal void RaiseOnClickEvent(object sender, System.EventArgs e) {
            if ((this.ClickEvent != null)) {
                this.ClickEvent(sender, e);
            }
        }
        
        internal void RaiseOnObjectDblClicked(object sender, _DTX4OLEEvents_ObjectDblClickedEvent e) {
            if ((this.ObjectDblClicked != null)) {
                this.ObjectDblClicked(sender, e);
            }
        }
        
        /// <summary>
        /// Error reports from the control arrive here, but the argument object carries no error
        /// code or text.
        /// </summary>
        internal void RaiseOnError(object sender, _DTX4OLEEvents_ErrorEvent e) {
            if ((this.Error != null)) {
                this.Error(sender, e);
            }
        }
        
        internal void RaiseOnObjectDeleted(object sender, _DTX4OLEEvents_ObjectDeletedEvent e) {
            if ((this.ObjectDeleted != null)) {
                this.ObjectDeleted(sender, e);
            }
        }
        
        internal void RaiseOnObjectCreated(object sender, _DTX4OLEEvents_ObjectCreatedEvent e) {
            if ((this.ObjectCreated != null)) {
                this.ObjectCreated(sender, e);
            }
        }
        
        /// <summary>
        /// ConnectTools arrives as a bare EventArgs like the other untyped notifications.
        /// </summary>
        internal void RaiseOnConnectTools(object sender, System.EventArgs e) {
            if ((this.ConnectTools != null)) {
                this.ConnectTools(sender, e);
            }
        }
        
        /// <summary>
        /// Zoom set and zoom get are separate events; each has its own typed argument class and
        /// listener list.
        /// </summary>
        internal void RaiseOnObjectSetZoom(object sender, _DTX4OLEEvents_ObjectSetZoomEvent e) {
            if ((this.ObjectSetZoom != null)) {
                this.ObjectSetZoom(sender, e);
            }
        }
        
        internal void RaiseOnObjectGetZoom(object sender, _DTX4OLEEvents_ObjectGetZoomEvent e) {
            if ((this.ObjectGetZoom != null)) {
                this.ObjectGetZoom(sender, e);
            }
        }
        
        internal void RaiseOnObjectPrint(object sender, _DTX4OLEEvents_ObjectPrintEvent e) {
            if ((this.ObjectPrint != null)) {
                this.ObjectPrint(sender, e);
            }
        }
        
        internal void RaiseOnObjectGetData(object sender, _DTX4OLEEvents_ObjectGetDataEvent e) {
            if ((this.ObjectGetData != null)) {
                this.ObjectGetData(sender, e);
            }
        }
        
        /// <summary>
        /// From here on, the raise methods call private delegate fields instead of events. A field
        /// stays null, and its raise does nothing, unless something assigns a listener to it.
        /// </summary>
        internal void RaiseOnObjectRightClicked(object sender, _DTX4OLEEvents_ObjectRightClickedEvent e) {
            if ((this.objectRightClickedHandler != null)) {
                this.objectRightClickedHandler(sender, e);
            }
        }
        
        internal void RaiseOnTextFrameActivated(object sender, _DTX4OLEEvents_TextFrameActivatedEvent e) {
            if ((this.textFrameActivatedHandler != null)) {
                this.textFrameActivatedHandler(sender, e);
            }
        }
        
        internal void RaiseOnTextFrameDeactivated(object sender, _DTX4OLEEvents_TextFrameDeactivatedEvent e) {
            if ((this.textFrameDeactivatedHandler != null)) {
                this.textFrameDeactivatedHandler(sender, e);
            }
        }
        
        /// <summary>
        /// EventHandler field, so any ordinary EventHandler method can listen for page changes.
        /// </summary>
        internal void RaiseOnPageChanged(object sender, System.EventArgs e) {
            if ((this.pageChangedHandler != null)) {
                this.pageChangedHandler(sender, e);
            }
        }
        
        internal void RaiseOnSectionChanged(object sender, System.EventArgs e) {
            if ((this.sectionChangedHandler != null)) {
                this.sectionChangedHandler(sender, e);
            }
        }
        
        /// <summary>
        /// Typed field: listeners must accept _DTX4OLEEvents_SpellCheckTextEvent, which holds no
        /// text.
        /// </summary>
        internal void RaiseOnSpellCheckText(object sender, _DTX4OLEEvents_SpellCheckTextEvent e) {
            if ((this.spellCheckTextHandler != null)) {
                this.spellCheckTextHandler(sender, e);
            }
        }
        
        /// <summary>
        /// Context menu opening notification; the empty argument offers no way to cancel the menu
        /// from here.
        /// </summary>
        internal void RaiseOnContextMenuOpening(object sender, _DTX4OLEEvents_ContextMenuOpeningEvent e) {
            if ((this.contextMenuOpeningHandler != null)) {
                this.contextMenuOpeningHandler(sender, e);
            }
        }
        
        internal void RaiseOnObjectSetData(object sender, _DTX4OLEEvents_ObjectSetDataEvent e) {
            if ((this.objectSetDataHandler != null)) {
                this.objectSetDataHandler(sender, e);
            }
        }
        
        internal void RaiseOnObjectGethWnd(object sender, _DTX4OLEEvents_ObjectGethWndEvent e) {
            if ((this.objectGethWndHandler != null)) {
                this.objectGethWndHandler(sender, e);
            }
        }
        
        internal void RaiseOnObjectScrollOut(object sender, _DTX4OLEEvents_ObjectScrollOutEvent e) {
            if ((this.objectScrollOutHandler != null)) {
                this.objectScrollOutHandler(sender, e);
            }
        }
        
        internal void RaiseOnAutoLink(object sender, System.EventArgs e) {
            if ((this.autoLinkHandler != null)) {
                this.autoLinkHandler(sender, e);
            }
        }
        
        internal void RaiseOnFieldEntered(object sender, _DTX4OLEEvents_FieldEnteredEvent e) {
            if ((this.fieldEnteredHandler != null)) {
                this.fieldEnteredHandler(sender, e);
            }
        }
        
        internal void RaiseOnFieldLeft(object sender, _DTX4OLEEvents_FieldLeftEvent e) {
            if ((this.fieldLeftHandler != null)) {
                this.fieldLeftHandler(sender, e);
            }
        }
        
        internal void RaiseOnHExpand(object sender, System.EventArgs e) {
            if ((this.hExpandHandler != null)) {
                this.hExpandHandler(sender, e);
            }
        }
        
        internal void RaiseOnVExpand(object sender, System.EventArgs e) {
            if ((this.vExpandHandler != null)) {
                this.vExpandHandler(sender, e);
            }
        }
        
        internal void RaiseOnZoomed(object sender, System.EventArgs e) {
            if ((this.zoomedHandler != null)) {
                this.zoomedHandler(sender, e);
            }
        }
        
        internal void RaiseOnCharFormatChange(object sender, System.EventArgs e) {
            if ((this.charFormatChangeHandler != null)) {
                this.charFormatChangeHandler(sender, e);
            }
        }
        
        internal void RaiseOnPageFormatChange(object sender, System.EventArgs e) {
            if ((this.pageFormatChangeHandler != null)) {
                this.pageFormatChangeHandler(sender, e);
            }
        }
        
        internal void RaiseOnParagraphChange(object sender, System.EventArgs e) {
            if ((this.paragraphChangeHandler != null)) {
                this.paragraphChangeHandler(sender, e);
            }
        }
        
        internal void RaiseOnParagraphFormatChange(object sender, System.EventArgs e) {
            if ((this.paragraphFormatChangeHandler != null)) {
                this.paragraphFormatChangeHandler(sender, e);
            }
        }
        
        /// <summary>
        /// CaretOut and the four directional caret events below are separate calls; the control
        /// decides which one it sends.
        /// </summary>
        internal void RaiseOnCaretOut(object sender, System.EventArgs e) {
            if ((this.caretOutHandler != null)) {
                this.caretOutHandler(sender, e);
            }
        }
        
        internal void RaiseOnCaretOutLeft(object sender, System.EventArgs e) {
            if ((this.caretOutLeftHandler != null)) {
                this.caretOutLeftHandler(sender, e);
            }
        }
        
        internal void RaiseOnCaretOutTop(object sender, System.EventArgs e) {
            if ((this.caretOutTopHandler != null)) {
                this.caretOutTopHandler(sender, e);
            }
        }
        
        internal void RaiseOnCaretOutRight(object sender, System.EventArgs e) {
            if ((this.caretOutRightHandler != null)) {
                this.caretOutRightHandler(sender, e);
            }
        }
        
        internal void RaiseOnCaretOutBottom(object sender, System.EventArgs e) {
            if ((this.caretOutBottomHandler != null)) {
                this.caretOutBottomHandler(sender, e);
            }
        }
        
        internal void RaiseOnAutoScroll(object sender, System.EventArgs e) {
            if ((this.autoScrollHandler != null)) {
                this.autoScrollHandler(sender, e);
            }
        }
        
        /// <summary>
        /// Key state change arrives with an empty EventArgs; current key states must be read
        /// elsewhere.
        /// </summary>
        internal void RaiseOnKeyStateChange(object sender, System.EventArgs e) {
            if ((this.keyStateChangeHandler != null)) {
                this.keyStateChangeHandler(sender, e);
            }
        }
        
        internal void RaiseOnViewClicked(object sender, _DTX4OLEEvents_ViewClickedEvent e) {
            if ((this.viewClickedHandler != null)) {
                this.viewClickedHandler(sender, e);
            }
        }
        
        internal void RaiseOnViewWordDblClicked(object sender, _DTX4OLEEvents_ViewWordDblClickedEvent e) {
            if ((this.viewWordDblClickedHandler != null)) {
                this.viewWordDblClickedHandler(sender, e);
            }
        }
        
        internal void RaiseOnTableCreated(object sender, _DTX4OLEEvents_TableCreatedEvent e) {
            if ((this.tableCreatedHandler != null)) {
                this.tableCreatedHandler(sender, e);
            }
        }
        
        internal void RaiseOnTableDeleted(object sender, _DTX4OLEEvents_TableDeletedEvent e) {
            if ((this.tableDeletedHandler != null)) {
                this.tableDeletedHandler(sender, e);
            }
        }
        
        /// <summary>
        /// Activation and deactivation of headers or footers go to two different fields, so a
        /// listener on one misses the other.
        /// </summary>
        internal void RaiseOnHeaderFooterActivated(object sender, _DTX4OLEEvents_HeaderFooterActivatedEvent e) {
            if ((this.headerFooterActivatedHandler != null)) {
                this.headerFooterActivatedHandler(sender, e);
            }
        }
        
        internal void RaiseOnHeaderFooterDeactivated(object sender, _DTX4OLEEvents_HeaderFooterDeactivatedEvent e) {
            if ((this.headerFooterDeactivatedHandler != null)) {
                this.headerFooterDeactivatedHandler(sender, e);
            }
        }
        
        internal void RaiseOnFieldLinkClicked(object sender, _DTX4OLEEvents_FieldLinkClickedEvent e) {
            if ((this.fieldLinkClickedHandler != null)) {
                this.fieldLinkClickedHandler(sender, e);
            }
        }
        
        internal void RaiseOnStyleListChanged(object sender, System.EventArgs e) {
            if ((this.styleListChangedHandler != null)) {
                this.styleListChangedHandler(sender, e);
            }
        }
        
        /// <summary>
        /// The multicaster's StyleChanged method calls this, which invokes
        /// styleChangedEventHandler.
        /// </summary>
        internal void RaiseOnStyleChangedEvent(object sender, System.EventArgs e) {
            if ((this.styleChangedEventHandler != null)) {
                this.styleChangedEventHandler(sender, e);
            }
        }
        
        internal void RaiseOnTableFormatChanged(object sender, System.EventArgs e) {
            if ((this.tableFormatChangedHandler != null)) {
                this.tableFormatChangedHandler(sender, e);
            }
        }
        
        /// <summary>
        /// Last raise method; it pairs with the multicaster's XMLNotWellFormed at the end of the
        /// sink class.
        /// </summary>
        internal void RaiseOnXMLNotWellFormed(object sender, _DTX4OLEEvents_XMLNotWellFormedEvent e) {
            if ((this.xmlNotWellFormedHandler != null)) {
                this.xmlNotWellFormedHandler(sender, e);
            }
        }
        
    }
    
    // The events' parameters are not known here and no caller reads them: the event classes carry none.
    public delegate void _DTX4OLEEvents_XMLInvalidEventHandler(object sender, _DTX4OLEEvents_XMLInvalidEvent e);
    
    /// <summary>
    /// Like every event class here, this is an empty reference type with a public parameterless
    /// constructor. The multicaster makes a new instance for each event, so listeners get a
    /// distinct object each time but no data.
    /// </summary>
    public class _DTX4OLEEvents_XMLInvalidEvent {
        
        public _DTX4OLEEvents_XMLInvalidEvent() {
        }
    }
    
    /// <summary>
    /// Same shape as EventHandler but typed to the key-down class. The event classes do not derive
    /// from EventArgs, so an EventHandler method cannot be attached to these typed events.
    /// </summary>
    public delegate void _DTX4OLEEvents_KeyDownEventHandler(object sender, _DTX4OLEEvents_KeyDownEvent e);
    
    /// <summary>
    /// New and empty for each key-down call; no key code is stored in it.
    /// </summary>
    public class _DTX4OLEEvents_KeyDownEvent {
        
        public _DTX4OLEEvents_KeyDownEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_KeyPressEventHandler(object sender, _DTX4OLEEvents_KeyPressEvent e);
    
    public class _DTX4OLEEvents_KeyPressEvent {
        
        public _DTX4OLEEvents_KeyPressEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_KeyUpEventHandler(object sender, _DTX4OLEEvents_KeyUpEvent e);
    
    public class _DTX4OLEEvents_KeyUpEvent {
        
        public _DTX4OLEEvents_KeyUpEvent() {
        }
    }
    
    /// <summary>
    /// The mouse delegates follow the key pattern: one delegate type and one argument class per COM
    /// event.
    /// </summary>
    public delegate void _DTX4OLEEvents_MouseDownEventHandler(object sender, _DTX4OLEEvents_MouseDownEvent e);
    
    public class _DTX4OLEEvents_MouseDownEvent {
        
        public _DTX4OLEEvents_MouseDownEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_MouseMoveEventHandler(object sender, _DTX4OLEEvents_MouseMoveEvent e);
    
    public class _DTX4OLEEvents_MouseMoveEvent {
        
        public _DTX4OLEEvents_MouseMoveEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_MouseUpEventHandler(object sender, _DTX4OLEEvents_MouseUpEvent e);
    
    public class _DTX4OLEEvents_MouseUpEvent {
        
        public _DTX4OLEEvents_MouseUpEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_FieldChangedEventHandler(object sender, _DTX4OLEEvents_FieldChangedEvent e);
    
    public class _DTX4OLEEvents_FieldChangedEvent {
        
        public _DTX4OLEEvents_FieldChangedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_FieldClickedEventHandler(object sender, _DTX4OLEEvents_FieldClickedEvent e);
    
    public class _DTX4OLEEvents_FieldClickedEvent {
        
        public _DTX4OLEEvents_FieldClickedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_FieldCreatedEventHandler(object sender, _DTX4OLEEvents_FieldCreatedEvent e);
    
    public class _DTX4OLEEvents_FieldCreatedEvent {
        
        public _DTX4OLEEvents_FieldCreatedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_FieldDblClickedEventHandler(object sender, _DTX4OLEEvents_FieldDblClickedEvent e);
    
    public class _DTX4OLEEvents_FieldDblClickedEvent {
        
        public _DTX4OLEEvents_FieldDblClickedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_FieldDeletedEventHandler(object sender, _DTX4OLEEvents_FieldDeletedEvent e);
    
    public class _DTX4OLEEvents_FieldDeletedEvent {
        
        public _DTX4OLEEvents_FieldDeletedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_FieldSetCursorEventHandler(object sender, _DTX4OLEEvents_FieldSetCursorEvent e);
    
    public class _DTX4OLEEvents_FieldSetCursorEvent {
        
        public _DTX4OLEEvents_FieldSetCursorEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectClickedEventHandler(object sender, _DTX4OLEEvents_ObjectClickedEvent e);
    
    public class _DTX4OLEEvents_ObjectClickedEvent {
        
        public _DTX4OLEEvents_ObjectClickedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectMovedEventHandler(object sender, _DTX4OLEEvents_ObjectMovedEvent e);
    
    public class _DTX4OLEEvents_ObjectMovedEvent {
        
        public _DTX4OLEEvents_ObjectMovedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectSizedEventHandler(object sender, _DTX4OLEEvents_ObjectSizedEvent e);
    
    public class _DTX4OLEEvents_ObjectSizedEvent {
        
        public _DTX4OLEEvents_ObjectSizedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectDblClickedEventHandler(object sender, _DTX4OLEEvents_ObjectDblClickedEvent e);
    
    public class _DTX4OLEEvents_ObjectDblClickedEvent {
        
        public _DTX4OLEEvents_ObjectDblClickedEvent() {
        }
    }
    
    /// <summary>
    /// Typed error delegate; listeners receive _DTX4OLEEvents_ErrorEvent, which has no members to
    /// inspect.
    /// </summary>
    public delegate void _DTX4OLEEvents_ErrorEventHandler(object sender, _DTX4OLEEvents_ErrorEvent e);
    
    public class _DTX4OLEEvents_ErrorEvent {
        
        public _DTX4OLEEvents_ErrorEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectDeletedEventHandler(object sender, _DTX4OLEEvents_ObjectDeletedEvent e);
    
    public class _DTX4OLEEvents_ObjectDeletedEvent {
        
        public _DTX4OLEEvents_ObjectDeletedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectCreatedEventHandler(object sender, _DTX4OLEEvents_ObjectCreatedEvent e);
    
    public class _DTX4OLEEvents_ObjectCreatedEvent {
        
        public _DTX4OLEEvents_ObjectCreatedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectSetZoomEventHandler(object sender, _DTX4OLEEvents_ObjectSetZoomEvent e);
    
    public class _DTX4OLEEvents_ObjectSetZoomEvent {
        
        public _DTX4OLEEvents_ObjectSetZoomEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectGetZoomEventHandler(object sender, _DTX4OLEEvents_ObjectGetZoomEvent e);
    
    public class _DTX4OLEEvents_ObjectGetZoomEvent {
        
        public _DTX4OLEEvents_ObjectGetZoomEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectPrintEventHandler(object sender, _DTX4OLEEvents_ObjectPrintEvent e);
    
    public class _DTX4OLEEvents_ObjectPrintEvent {
        
        public _DTX4OLEEvents_ObjectPrintEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectGetDataEventHandler(object sender, _DTX4OLEEvents_ObjectGetDataEvent e);
    
    public class _DTX4OLEEvents_ObjectGetDataEvent {
        
        public _DTX4OLEEvents_ObjectGetDataEvent() {
        }
    }
    
    /// <summary>
    /// This delegate and the ones after it type the private handler fields rather than public
    /// events.
    /// </summary>
    public delegate void _DTX4OLEEvents_ObjectRightClickedEventHandler(object sender, _DTX4OLEEvents_ObjectRightClickedEvent e);
    
    public class _DTX4OLEEvents_ObjectRightClickedEvent {
        
        public _DTX4OLEEvents_ObjectRightClickedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_TextFrameActivatedEventHandler(object sender, _DTX4OLEEvents_TextFrameActivatedEvent e);
    
    public class _DTX4OLEEvents_TextFrameActivatedEvent {
        
        public _DTX4OLEEvents_TextFrameActivatedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_TextFrameDeactivatedEventHandler(object sender, _DTX4OLEEvents_TextFrameDeactivatedEvent e);
    
    public class _DTX4OLEEvents_TextFrameDeactivatedEvent {
        
        public _DTX4OLEEvents_TextFrameDeactivatedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_SpellCheckTextEventHandler(object sender, _DTX4OLEEvents_SpellCheckTextEvent e);
    
    public class _DTX4OLEEvents_SpellCheckTextEvent {
        
        public _DTX4OLEEvents_SpellCheckTextEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ContextMenuOpeningEventHandler(object sender, _DTX4OLEEvents_ContextMenuOpeningEvent e);
    
    public class _DTX4OLEEvents_ContextMenuOpeningEvent {
        
        public _DTX4OLEEvents_ContextMenuOpeningEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectSetDataEventHandler(object sender, _DTX4OLEEvents_ObjectSetDataEvent e);
    
    public class _DTX4OLEEvents_ObjectSetDataEvent {
        
        public _DTX4OLEEvents_ObjectSetDataEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectGethWndEventHandler(object sender, _DTX4OLEEvents_ObjectGethWndEvent e);
    
    public class _DTX4OLEEvents_ObjectGethWndEvent {
        
        public _DTX4OLEEvents_ObjectGethWndEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ObjectScrollOutEventHandler(object sender, _DTX4OLEEvents_ObjectScrollOutEvent e);
    
    public class _DTX4OLEEvents_ObjectScrollOutEvent {
        
        public _DTX4OLEEvents_ObjectScrollOutEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_FieldEnteredEventHandler(object sender, _DTX4OLEEvents_FieldEnteredEvent e);
    
    public class _DTX4OLEEvents_FieldEnteredEvent {
        
        public _DTX4OLEEvents_FieldEnteredEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_FieldLeftEventHandler(object sender, _DTX4OLEEvents_FieldLeftEvent e);
    
    public class _DTX4OLEEvents_FieldLeftEvent {
        
        public _DTX4OLEEvents_FieldLeftEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ViewClickedEventHandler(object sender, _DTX4OLEEvents_ViewClickedEvent e);
    
    public class _DTX4OLEEvents_ViewClickedEvent {
        
        public _DTX4OLEEvents_ViewClickedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_ViewWordDblClickedEventHandler(object sender, _DTX4OLEEvents_ViewWordDblClickedEvent e);
    
    public class _DTX4OLEEvents_ViewWordDblClickedEvent {
        
        public _DTX4OLEEvents_ViewWordDblClickedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_TableCreatedEventHandler(object sender, _DTX4OLEEvents_TableCreatedEvent e);
    
    public class _DTX4OLEEvents_TableCreatedEvent {
        
        public _DTX4OLEEvents_TableCreatedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_TableDeletedEventHandler(object sender, _DTX4OLEEvents_TableDeletedEvent e);
    
    public class _DTX4OLEEvents_TableDeletedEvent {
        
        public _DTX4OLEEvents_TableDeletedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_HeaderFooterActivatedEventHandler(object sender, _DTX4OLEEvents_HeaderFooterActivatedEvent e);
    
    public class _DTX4OLEEvents_HeaderFooterActivatedEvent {
        
        public _DTX4OLEEvents_HeaderFooterActivatedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_HeaderFooterDeactivatedEventHandler(object sender, _DTX4OLEEvents_HeaderFooterDeactivatedEvent e);
    
    public class _DTX4OLEEvents_HeaderFooterDeactivatedEvent {
        
        public _DTX4OLEEvents_HeaderFooterDeactivatedEvent() {
        }
    }
    
    public delegate void _DTX4OLEEvents_FieldLinkClickedEventHandler(object sender, _DTX4OLEEvents_FieldLinkClickedEvent e);
    
    public class _DTX4OLEEvents_FieldLinkClickedEvent {
        
        public _DTX4OLEEvents_FieldLinkClickedEvent() {
        }
    }
    
    /// <summary>
    /// The last delegate, used by xmlNotWellFormedHandler.
    /// </summary>
    public delegate void _DTX4OLEEvents_XMLNotWellFormedEventHandler(object sender, _DTX4OLEEvents_XMLNotWellFormedEvent e);
    
    public class _DTX4OLEEvents_XMLNotWellFormedEvent {
        
        public _DTX4OLEEvents_XMLNotWellFormedEvent() {
        }
    }
    
    /// <summary>
    /// The sink the connection point calls for each _DTX4OLEEvents event. Its methods take no
    /// arguments, and each forwards to exactly one RaiseOn method on parent with parent as sender,
    /// so listeners see the wrapper, not this sink.
    /// </summary>
    public class AxTXTextControlEventMulticaster : Tx4oleLib._DTX4OLEEvents {
        
        /// <summary>
        /// Set once in the constructor and never checked. If parent is null, every event throws
        /// NullReferenceException back into the COM caller.
        /// </summary>
        private AxTXTextControl parent;
        
        public AxTXTextControlEventMulticaster(AxTXTextControl parent) {
            // CreateSink passes the wrapper itself here, which ties the sink to one wrapper
            // instance.
            this.parent = parent;
        }
        
        public virtual void XMLInvalid() {
            // The XMLInvalid event class is created even when no listener is attached;
            // RaiseOnXMLInvalid then drops it.
            _DTX4OLEEvents_XMLInvalidEvent xMLInvalidEvent = new _DTX4OLEEvents_XMLInvalidEvent();
            this.parent.RaiseOnXMLInvalid(this.parent, xMLInvalidEvent);
        }
        
        public virtual void Change() {
            // Change is forwarded with a fresh EventArgs, and the sender is the wrapper, not this
            // sink.
            System.EventArgs changeEvent = new System.EventArgs();
            this.parent.RaiseOnChange(this.parent, changeEvent);
        }
        
        public virtual void DblClick() {
            System.EventArgs dblClickEvent = new System.EventArgs();
            this.parent.RaiseOnDblClick(this.parent, dblClickEvent);
        }
        
        public virtual void HScroll() {
            System.EventArgs hScrollEvent = new System.EventArgs();
            this.parent.RaiseOnHScroll(this.parent, hScrollEvent);
        }
        
        public virtual void VScroll() {
            System.EventArgs vScrollEvent = new System.EventArgs();
            this.parent.RaiseOnVScroll(this.parent, vScrollEvent);
        }
        
        public virtual void PosChange() {
            System.EventArgs posChangeEvent = new System.EventArgs();
            this.parent.RaiseOnPosChange(this.parent, posChangeEvent);
        }
        
        /// <summary>
        /// The COM Move event is forwarded to RaiseOnMoveEvent, which raises MoveEvent on the
        /// wrapper.
        /// </summary>
        public virtual void Move() {
            System.EventArgs moveEvent = new System.EventArgs();
            this.parent.RaiseOnMoveEvent(this.parent, moveEvent);
        }
        
        /// <summary>
        /// The COM Size event is forwarded to RaiseOnSizeEvent and raised as SizeEvent.
        /// </summary>
        public virtual void Size() {
            System.EventArgs sizeEvent = new System.EventArgs();
            this.parent.RaiseOnSizeEvent(this.parent, sizeEvent);
        }
        
        /// <summary>
        /// KeyDown from the control is forwarded as KeyDownEvent with an empty typed argument.
        /// </summary>
        public virtual void KeyDown() {
            _DTX4OLEEvents_KeyDownEvent keyDownEvent = new _DTX4OLEEvents_KeyDownEvent();
            this.parent.RaiseOnKeyDownEvent(this.parent, keyDownEvent);
        }
        
        public virtual void KeyPress() {
            _DTX4OLEEvents_KeyPressEvent keyPressEvent = new _DTX4OLEEvents_KeyPressEvent();
            this.parent.RaiseOnKeyPressEvent(this.parent, keyPressEvent);
        }
        
        public virtual void KeyUp() {
            _DTX4OLEEvents_KeyUpEvent keyUpEvent = new _DTX4OLEEvents_KeyUpEvent();
            this.parent.RaiseOnKeyUpEvent(this.parent, keyUpEvent);
        }
        
        public virtual void MouseDown() {
            _DTX4OLEEvents_MouseDownEvent mouseDownEvent = new _DTX4OLEEvents_MouseDownEvent();
            this.parent.RaiseOnMouseDownEvent(this.parent, mouseDownEvent);
        }
        
        /// <summary>
        /// Runs once for each mouse move the control reports, allocating a new argument object
        /// every time.
        /// </summary>
        public virtual void MouseMove() {
            _DTX4OLEEvents_MouseMoveEvent mouseMoveEvent = new _DTX4OLEEvents_MouseMoveEvent();
            this.parent.RaiseOnMouseMoveEvent(this.parent, mouseMoveEvent);
        }
        
        public virtual void MouseUp() {
            _DTX4OLEEvents_MouseUpEvent mouseUpEvent = new _DTX4OLEEvents_MouseUpEvent();
            this.parent.RaiseOnMouseUpEvent(this.parent, mouseUpEvent);
        }
        
        public virtual void FieldChanged() {
            _DTX4OLEEvents_FieldChangedEvent fieldChangedEvent = new _DTX4OLEEvents_FieldChangedEvent();
            this.parent.RaiseOnFieldChanged(this.parent, fieldChangedEvent);
        }
        
        public virtual void FieldClicked() {
            _DTX4OLEEvents_FieldClickedEvent fieldClickedEvent = new _DTX4OLEEvents_FieldClickedEvent();
            this.parent.RaiseOnFieldClicked(this.parent, fieldClickedEvent);
        }
        
        public virtual void FieldCreated() {
            _DTX4OLEEvents_FieldCreatedEvent fieldCreatedEvent = new _DTX4OLEEvents_FieldCreatedEvent();
            this.parent.RaiseOnFieldCreated(this.parent, fieldCreatedEvent);
        }
        
        public virtual void FieldDblClicked() {
            _DTX4OLEEvents_FieldDblClickedEvent fieldDblClickedEvent = new _DTX4OLEEvents_FieldDblClickedEvent();
            this.parent.RaiseOnFieldDblClicked(this.parent, fieldDblClickedEvent);
        }
        
        public virtual void FieldDeleted() {
            _DTX4OLEEvents_FieldDeletedEvent fieldDeletedEvent = new _DTX4OLEEvents_FieldDeletedEvent();
            this.parent.RaiseOnFieldDeleted(this.parent, fieldDeletedEvent);
        }
        
        public virtual void FieldSetCursor() {
            _DTX4OLEEvents_FieldSetCursorEvent fieldSetCursorEvent = new _DTX4OLEEvents_FieldSetCursorEvent();
            this.parent.RaiseOnFieldSetCursor(this.parent, fieldSetCursorEvent);
        }
        
        public virtual void ObjectClicked() {
            _DTX4OLEEvents_ObjectClickedEvent objectClickedEvent = new _DTX4OLEEvents_ObjectClickedEvent();
            this.parent.RaiseOnObjectClicked(this.parent, objectClickedEvent);
        }
        
        public virtual void ObjectMoved() {
            _DTX4OLEEvents_ObjectMovedEvent objectMovedEvent = new _DTX4OLEEvents_ObjectMovedEvent();
            this.parent.RaiseOnObjectMoved(this.parent, objectMovedEvent);
        }
        
        public virtual void ObjectSized() {
            _DTX4OLEEvents_ObjectSizedEvent objectSizedEvent = new _DTX4OLEEvents_ObjectSizedEvent();
            this.parent.RaiseOnObjectSized(this.parent, objectSizedEvent);
        }
        
        /// <summary>
        /// Click from the control is forwarded to RaiseOnClickEvent, which raises ClickEvent.
        /// </summary>
        public virtual void Click() {
            System.EventArgs clickEvent = new System.EventArgs();
            this.parent.RaiseOnClickEvent(this.parent, clickEvent);
        }
        
        public virtual void ObjectDblClicked() {
            _DTX4OLEEvents_ObjectDblClickedEvent objectDblClickedEvent = new _DTX4OLEEvents_ObjectDblClickedEvent();
            this.parent.RaiseOnObjectDblClicked(this.parent, objectDblClickedEvent);
        }
        
        /// <summary>
        /// Error from the control is forwarded with an empty error argument.
        /// </summary>
        public virtual void Error() {
            _DTX4OLEEvents_ErrorEvent errorEvent = new _DTX4OLEEvents_ErrorEvent();
            this.parent.RaiseOnError(this.parent, errorEvent);
        }
        
        public virtual void ObjectDeleted() {
            _DTX4OLEEvents_ObjectDeletedEvent objectDeletedEvent = new _DTX4OLEEvents_ObjectDeletedEvent();
            this.parent.RaiseOnObjectDeleted(this.parent, objectDeletedEvent);
        }
        
        public virtual void ObjectCreated() {
            _DTX4OLEEvents_ObjectCreatedEvent objectCreatedEvent = new _DTX4OLEEvents_ObjectCreatedEvent();
            this.parent.RaiseOnObjectCreated(this.parent, objectCreatedEvent);
        }
        
        public virtual void ConnectTools() {
            System.EventArgs connectToolsEvent = new System.EventArgs();
            this.parent.RaiseOnConnectTools(this.parent, connectToolsEvent);
        }
        
        public virtual void ObjectSetZoom() {
            _DTX4OLEEvents_ObjectSetZoomEvent objectSetZoomEvent = new _DTX4OLEEvents_ObjectSetZoomEvent();
            this.parent.RaiseOnObjectSetZoom(this.parent, objectSetZoomEvent);
        }
        
        public virtual void ObjectGetZoom() {
            _DTX4OLEEvents_ObjectGetZoomEvent objectGetZoomEvent = new _DTX4OLEEvents_ObjectGetZoomEvent();
            this.parent.RaiseOnObjectGetZoom(this.parent, objectGetZoomEvent);
        }
        
        public virtual void ObjectPrint() {
            _DTX4OLEEvents_ObjectPrintEvent objectPrintEvent = new _DTX4OLEEvents_ObjectPrintEvent();
            this.parent.RaiseOnObjectPrint(this.parent, objectPrintEvent);
        }
        
        public virtual void ObjectGetData() {
            _DTX4OLEEvents_ObjectGetDataEvent objectGetDataEvent = new _DTX4OLEEvents_ObjectGetDataEvent();
            this.parent.RaiseOnObjectGetData(this.parent, objectGetDataEvent);
        }
        
        /// <summary>
        /// The first of the events that go through a private delegate field; with no listener
        /// assigned, the call ends silently inside RaiseOnObjectRightClicked.
        /// </summary>
        public virtual void ObjectRightClicked() {
            _DTX4OLEEvents_ObjectRightClickedEvent objectRightClickedEvent = new _DTX4OLEEvents_ObjectRightClickedEvent();
            this.parent.RaiseOnObjectRightClicked(this.parent, objectRightClickedEvent);
        }
        
        public virtual void TextFrameActivated() {
            _DTX4OLEEvents_TextFrameActivatedEvent textFrameActivatedEvent = new _DTX4OLEEvents_TextFrameActivatedEvent();
            this.parent.RaiseOnTextFrameActivated(this.parent, textFrameActivatedEvent);
        }
        
        public virtual void TextFrameDeactivated() {
            _DTX4OLEEvents_TextFrameDeactivatedEvent textFrameDeactivatedEvent = new _DTX4OLEEvents_TextFrameDeactivatedEvent();
            this.parent.RaiseOnTextFrameDeactivated(this.parent, textFrameDeactivatedEvent);
        }
        
        /// <summary>
        /// Forwarded as a bare EventArgs to pageChangedHandler through RaiseOnPageChanged.
        /// </summary>
        public virtual void PageChanged() {
            System.EventArgs pageChangedEvent = new System.EventArgs();
            this.parent.RaiseOnPageChanged(this.parent, pageChangedEvent);
        }
        
        public virtual void SectionChanged() {
            System.EventArgs sectionChangedEvent = new System.EventArgs();
            this.parent.RaiseOnSectionChanged(this.parent, sectionChangedEvent);
        }
        
        public virtual void SpellCheckText() {
            _DTX4OLEEvents_SpellCheckTextEvent spellCheckTextEvent = new _DTX4OLEEvents_SpellCheckTextEvent();
            this.parent.RaiseOnSpellCheckText(this.parent, spellCheckTextEvent);
        }
        
        public virtual void ContextMenuOpening() {
            _DTX4OLEEvents_ContextMenuOpeningEvent contextMenuOpeningEvent = new _DTX4OLEEvents_ContextMenuOpeningEvent();
            this.parent.RaiseOnContextMenuOpening(this.parent, contextMenuOpeningEvent);
        }
        
        public virtual void ObjectSetData() {
            _DTX4OLEEvents_ObjectSetDataEvent objectSetDataEvent = new _DTX4OLEEvents_ObjectSetDataEvent();
            this.parent.RaiseOnObjectSetData(this.parent, objectSetDataEvent);
        }
        
        public virtual void ObjectGethWnd() {
            _DTX4OLEEvents_ObjectGethWndEvent objectGethWndEvent = new _DTX4OLEEvents_ObjectGethWndEvent();
            this.parent.RaiseOnObjectGethWnd(this.parent, objectGethWndEvent);
        }
        
        public virtual void ObjectScrollOut() {
            _DTX4OLEEvents_ObjectScrollOutEvent objectScrollOutEvent = new _DTX4OLEEvents_ObjectScrollOutEvent();
            this.parent.RaiseOnObjectScrollOut(this.parent, objectScrollOutEvent);
        }
        
        public virtual void AutoLink() {
            System.EventArgs autoLinkEvent = new System.EventArgs();
            this.parent.RaiseOnAutoLink(this.parent, autoLinkEvent);
        }
        
        public virtual void FieldEntered() {
            _DTX4OLEEvents_FieldEnteredEvent fieldEnteredEvent = new _DTX4OLEEvents_FieldEnteredEvent();
            this.parent.RaiseOnFieldEntered(this.parent, fieldEnteredEvent);
        }
        
        public virtual void FieldLeft() {
            _DTX4OLEEvents_FieldLeftEvent fieldLeftEvent = new _DTX4OLEEvents_FieldLeftEvent();
            this.parent.RaiseOnFieldLeft(this.parent, fieldLeftEvent);
        }
        
        public virtual void HExpand() {
            System.EventArgs hExpandEvent = new System.EventArgs();
            this.parent.RaiseOnHExpand(this.parent, hExpandEvent);
        }
        
        public virtual void VExpand() {
            System.EventArgs vExpandEvent = new System.EventArgs();
            this.parent.RaiseOnVExpand(this.parent, vExpandEvent);
        }
        
        public virtual void Zoomed() {
            System.EventArgs zoomedEvent = new System.EventArgs();
            this.parent.RaiseOnZoomed(this.parent, zoomedEvent);
        }
        
        public virtual void CharFormatChange() {
            System.EventArgs charFormatChangeEvent = new System.EventArgs();
            this.parent.RaiseOnCharFormatChange(this.parent, charFormatChangeEvent);
        }
        
        public virtual void PageFormatChange() {
            System.EventArgs pageFormatChangeEvent = new System.EventArgs();
            this.parent.RaiseOnPageFormatChange(this.parent, pageFormatChangeEvent);
        }
        
        public virtual void ParagraphChange() {
            System.EventArgs paragraphChangeEvent = new System.EventArgs();
            this.parent.RaiseOnParagraphChange(this.parent, paragraphChangeEvent);
        }
        
        public virtual void ParagraphFormatChange() {
            System.EventArgs paragraphFormatChangeEvent = new System.EventArgs();
            this.parent.RaiseOnParagraphFormatChange(this.parent, paragraphFormatChangeEvent);
        }
        
        /// <summary>
        /// Each caret method forwards to its own raise method; none of them calls another.
        /// </summary>
        public virtual void CaretOut() {
            System.EventArgs caretOutEvent = new System.EventArgs();
            this.parent.RaiseOnCaretOut(this.parent, caretOutEvent);
        }
        
        public virtual void CaretOutLeft() {
            System.EventArgs caretOutLeftEvent = new System.EventArgs();
            this.parent.RaiseOnCaretOutLeft(this.parent, caretOutLeftEvent);
        }
        
        public virtual void CaretOutTop() {
            System.EventArgs caretOutTopEvent = new System.EventArgs();
            this.parent.RaiseOnCaretOutTop(this.parent, caretOutTopEvent);
        }
        
        public virtual void CaretOutRight() {
            System.EventArgs caretOutRightEvent = new System.EventArgs();
            this.parent.RaiseOnCaretOutRight(this.parent, caretOutRightEvent);
        }
        
        public virtual void CaretOutBottom() {
            System.EventArgs caretOutBottomEvent = new System.EventArgs();
            this.parent.RaiseOnCaretOutBottom(this.parent, caretOutBottomEvent);
        }
        
        public virtual void AutoScroll() {
            System.EventArgs autoScrollEvent = new System.EventArgs();
            this.parent.RaiseOnAutoScroll(this.parent, autoScrollEvent);
        }
        
        public virtual void KeyStateChange() {
            System.EventArgs keyStateChangeEvent = new System.EventArgs();
            this.parent.RaiseOnKeyStateChange(this.parent, keyStateChangeEvent);
        }
        
        public virtual void ViewClicked() {
            _DTX4OLEEvents_ViewClickedEvent viewClickedEvent = new _DTX4OLEEvents_ViewClickedEvent();
            this.parent.RaiseOnViewClicked(this.parent, viewClickedEvent);
        }
        
        public virtual void ViewWordDblClicked() {
            _DTX4OLEEvents_ViewWordDblClickedEvent viewWordDblClickedEvent = new _DTX4OLEEvents_ViewWordDblClickedEvent();
            this.parent.RaiseOnViewWordDblClicked(this.parent, viewWordDblClickedEvent);
        }
        
        public virtual void TableCreated() {
            _DTX4OLEEvents_TableCreatedEvent tableCreatedEvent = new _DTX4OLEEvents_TableCreatedEvent();
            this.parent.RaiseOnTableCreated(this.parent, tableCreatedEvent);
        }
        
        public virtual void TableDeleted() {
            _DTX4OLEEvents_TableDeletedEvent tableDeletedEvent = new _DTX4OLEEvents_TableDeletedEvent();
            this.parent.RaiseOnTableDeleted(this.parent, tableDeletedEvent);
        }
        
        public virtual void HeaderFooterActivated() {
            _DTX4OLEEvents_HeaderFooterActivatedEvent headerFooterActivatedEvent = new _DTX4OLEEvents_HeaderFooterActivatedEvent();
            this.parent.RaiseOnHeaderFooterActivated(this.parent, headerFooterActivatedEvent);
        }
        
        public virtual void HeaderFooterDeactivated() {
            _DTX4OLEEvents_HeaderFooterDeactivatedEvent headerFooterDeactivatedEvent = new _DTX4OLEEvents_HeaderFooterDeactivatedEvent();
            this.parent.RaiseOnHeaderFooterDeactivated(this.parent, headerFooterDeactivatedEvent);
        }
        
        public virtual void FieldLinkClicked() {
            _DTX4OLEEvents_FieldLinkClickedEvent fieldLinkClickedEvent = new _DTX4OLEEvents_FieldLinkClickedEvent();
            this.parent.RaiseOnFieldLinkClicked(this.parent, fieldLinkClickedEvent);
        }
        
        public virtual void StyleListChanged() {
            System.EventArgs styleListChangedEvent = new System.EventArgs();
            this.parent.RaiseOnStyleListChanged(this.parent, styleListChangedEvent);
        }
        
        /// <summary>
        /// The COM StyleChanged method forwards to RaiseOnStyleChangedEvent, the one raise method
        /// whose name adds an Event suffix.
        /// </summary>
        public virtual void StyleChanged() {
            System.EventArgs styleChangedEvent = new System.EventArgs();
            this.parent.RaiseOnStyleChangedEvent(this.parent, styleChangedEvent);
        }
        
        public virtual void TableFormatChanged() {
            System.EventArgs tableFormatChangedEvent = new System.EventArgs();
            this.parent.RaiseOnTableFormatChanged(this.parent, tableFormatChangedEvent);
        }
        
        public virtual void XMLNotWellFormed() {
            // The final forwarder: it builds the empty not-well-formed argument and hands it to
            // RaiseOnXMLNotWellFormed.
            _DTX4OLEEvents_XMLNotWellFormedEvent xMLNotWellFormedEvent = new _DTX4OLEEvents_XMLNotWellFormedEvent();
            this.parent.RaiseOnXMLNotWellFormed(this.parent, xMLNotWellFormedEvent);
        }
        
    }
}
