namespace AxTx4oleLib {
    using System;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    
    
    public partial class AxTXTextControl : System.Windows.Forms.AxHost {

        #region Property Proxies 
        /// <summary>
        /// ObjectPosY Property Proxy
        /// </summary>
        [DispId(240)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int ObjectPosY {
            get {
                // The hosted control exists only after the handle is created and the component is
                // instantiated. Before that, or after it is torn down, the reference is null.
                // Throwing here gives callers a Windows Forms exception that names the property
                // and the access kind, rather than a null reference error.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ObjectPosY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The value is returned as the hosted component reports it. This wrapper does no
                // conversion or range checking, so any limits on the value are the component's
                // own.
                return this.ocx.ObjectPosY;
            }
            set {
                // Setters are guarded the same way as getters, so assigning during designer setup
                // or before the handle exists throws instead of being silently dropped.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ObjectPosY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The value is passed straight through. Whether it takes effect at once, or is
                // rejected, depends entirely on the hosted component.
                this.ocx.ObjectPosY = value;
            }
        }
        
        /// <summary>
        /// AllowDrag Property Proxy
        /// </summary>
        [DispId(241)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool AllowDrag {
            get {
                // Every proxy repeats this guard. A new property added by hand needs the same
                // check, with its own name and the correct invoke kind, or failures become plain
                // null reference errors.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AllowDrag", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AllowDrag;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AllowDrag", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AllowDrag = value;
            }
        }
        
        /// <summary>
        /// CtlAllowDrop Property Proxy
        /// </summary>
        [DispId(242)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CtlAllowDrop {
            get {
                // The wrapper property carries a different name because AxHost already inherits
                // AllowDrop from Control. It still forwards to the component's own AllowDrop.
                // Renaming it back would hide the inherited member and change what designers and
                // callers bind to.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlAllowDrop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // This reads the component's AllowDrop, not the Windows Forms Control.AllowDrop of
                // the host window. The two settings are independent.
                return this.ocx.AllowDrop;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlAllowDrop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Setting this leaves the inherited Control.AllowDrop unchanged. Drag-and-drop on
                // the host window still follows its own setting.
                this.ocx.AllowDrop = value;
            }
        }
        
        /// <summary>
        /// EnableSpellChecking Property Proxy
        /// </summary>
        [DispId(247)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool EnableSpellChecking {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableSpellChecking", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EnableSpellChecking;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableSpellChecking", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EnableSpellChecking = value;
            }
        }
        
        /// <summary>
        /// MisspelledWords Property Proxy
        /// </summary>
        [DispId(248)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int MisspelledWords {
            get {
                // The guard message uses the wrapper's property name, so exceptions match what
                // callers wrote.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MisspelledWords", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MisspelledWords;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MisspelledWords", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // This forwards a setter even for a value that reads like a result of checking.
                // What the component does with a written value is up to it.
                this.ocx.MisspelledWords = value;
            }
        }
        
        /// <summary>
        /// MisspelledWordAtInputPos Property Proxy
        /// </summary>
        [DispId(252)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int MisspelledWordAtInputPos {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MisspelledWordAtInputPos", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MisspelledWordAtInputPos;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MisspelledWordAtInputPos", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MisspelledWordAtInputPos = value;
            }
        }
        
        /// <summary>
        /// TableCanMergeCells Property Proxy
        /// </summary>
        [DispId(256)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool TableCanMergeCells {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TableCanMergeCells", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TableCanMergeCells;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TableCanMergeCells", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TableCanMergeCells = value;
            }
        }
        
        /// <summary>
        /// TableCanSplitCells Property Proxy
        /// </summary>
        [DispId(257)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool TableCanSplitCells {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TableCanSplitCells", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TableCanSplitCells;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TableCanSplitCells", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TableCanSplitCells = value;
            }
        }
        
        /// <summary>
        /// SelectionViewMode Property Proxy
        /// </summary>
        [DispId(259)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short SelectionViewMode {
            get {
                // Short-typed properties mirror 16-bit parameters in the component's interface.
                // Values outside the short range cannot reach the component because the cast
                // happens at the caller.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SelectionViewMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SelectionViewMode;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SelectionViewMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The value is passed unchanged. Valid modes are defined by the component, not
                // checked here.
                this.ocx.SelectionViewMode = value;
            }
        }
        
        /// <summary>
        /// ObjectTransparency Property Proxy
        /// </summary>
        [DispId(262)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short ObjectTransparency {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ObjectTransparency", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ObjectTransparency;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ObjectTransparency", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ObjectTransparency = value;
            }
        }
        
        /// <summary>
        /// SectionRestartPageNumbering Property Proxy
        /// </summary>
        [DispId(265)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short SectionRestartPageNumbering {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SectionRestartPageNumbering", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SectionRestartPageNumbering;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SectionRestartPageNumbering", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SectionRestartPageNumbering = value;
            }
        }
        
        /// <summary>
        /// PermanentControlChars Property Proxy
        /// </summary>
        [DispId(266)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual Tx4oleLib.ControlCharConstants PermanentControlChars {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PermanentControlChars", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The enum value crosses the interop boundary as its underlying integer. Combined
                // flag values and undefined numbers are not filtered by the wrapper.
                return this.ocx.PermanentControlChars;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PermanentControlChars", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // An undefined enum value is not rejected here. Any validation happens inside the
                // component.
                this.ocx.PermanentControlChars = value;
            }
        }
        
        /// <summary>
        /// CtlRightToLeft Property Proxy
        /// </summary>
        [DispId(271)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CtlRightToLeft {
            get {
                // Named with a prefix because Control already defines RightToLeft, of a different
                // type, on AxHost. This proxy forwards a bool to the component's own RightToLeft
                // and does not touch the inherited Windows Forms setting.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlRightToLeft", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // This reflects only the component's flag. Control.RightToLeft on the host window
                // can differ from it.
                return this.ocx.RightToLeft;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlRightToLeft", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Changing this does not raise the Windows Forms RightToLeftChanged event, because
                // the inherited property is not involved.
                this.ocx.RightToLeft = value;
            }
        }
        
        /// <summary>
        /// TextDirection Property Proxy
        /// </summary>
        [DispId(273)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual Tx4oleLib.TextDirectionConstants TextDirection {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TextDirection", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Reads pass the component's enum through as is. This is separate from the bool
                // read by CtlRightToLeft, which the wrapper does not keep in step with it.
                return this.ocx.TextDirection;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TextDirection", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TextDirection = value;
            }
        }
        
        /// <summary>
        /// Locale Property Proxy
        /// </summary>
        [DispId(274)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int Locale {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Locale", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // This returns the component's own Locale integer. It is not derived from the
                // thread culture or the form's settings.
                return this.ocx.Locale;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Locale", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Locale = value;
            }
        }
        
        /// <summary>
        /// Justification Property Proxy
        /// </summary>
        [DispId(276)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual Tx4oleLib.JustificationConstants Justification {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Justification", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Justification;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Justification", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Justification = value;
            }
        }
        
        /// <summary>
        /// ClipboardFormats Property Proxy
        /// </summary>
        [DispId(284)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual object ClipboardFormats {
            get {
                // Typed as object because the interop signature exposes a VARIANT. The runtime
                // type of the returned value is whatever the marshaller produces for the
                // component's result.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ClipboardFormats", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ClipboardFormats;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ClipboardFormats", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Any object is accepted here and marshalled as a VARIANT. A value the component
                // cannot interpret fails inside the call, not in this wrapper.
                this.ocx.ClipboardFormats = value;
            }
        }
        
        /// <summary>
        /// PageCount Property Proxy
        /// </summary>
        [DispId(288)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short PageCount {
            get {
                // A short limits the reported count to 32767. Larger counts cannot be represented
                // by this signature.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PageCount", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PageCount;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PageCount", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PageCount = value;
            }
        }
        
        /// <summary>
        /// ParagraphCount Property Proxy
        /// </summary>
        [DispId(289)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short ParagraphCount {
            get {
                // Like PageCount, this is limited to the short range by the interop signature.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ParagraphCount", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ParagraphCount;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ParagraphCount", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ParagraphCount = value;
            }
        }
        
        /// <summary>
        /// SupportedFonts Property Proxy
        /// </summary>
        [DispId(290)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string SupportedFonts {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SupportedFonts", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // A null return from the component surfaces as a null string; it is not replaced
                // with an empty one.
                return this.ocx.SupportedFonts;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SupportedFonts", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SupportedFonts = value;
            }
        }
        #endregion
        
        #region Event Proxies 
        
        /// <summary>
        /// ObjectRightClicked Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ObjectRightClickedEventHandler ObjectRightClicked {
            // Synchronized locks on this instance, so concurrent add and remove calls on any of
            // these events serialize against each other and against any other code that locks on
            // the control.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Combine with a null backing delegate yields the new handler alone, so the first
                // subscription needs no special case. Adding the same handler twice makes it run
                // twice per notification.
                this.a = ((_DTX4OLEEvents_ObjectRightClickedEventHandler)(System.Delegate.Combine(this.a, value)));
            }
            // Remove takes the same instance lock as add, so a read-modify-write on the backing
            // delegate cannot interleave and lose a subscription.
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removing a handler that was never added leaves the list unchanged. Removing the
                // last handler sets the backing field to null, which any raising code must allow
                // for.
                this.a = ((_DTX4OLEEvents_ObjectRightClickedEventHandler)(System.Delegate.Remove(this.a, value)));
            }
        }
        
        /// <summary>
        /// TextFrameActivated Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_TextFrameActivatedEventHandler TextFrameActivated {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Each event keeps its own backing field. Reusing one field for two events would
                // mix their subscriber lists.
                this.b = ((_DTX4OLEEvents_TextFrameActivatedEventHandler)(System.Delegate.Combine(this.b, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.b = ((_DTX4OLEEvents_TextFrameActivatedEventHandler)(System.Delegate.Remove(this.b, value)));
            }
        }
        
        /// <summary>
        /// TextFrameDeactivated Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_TextFrameDeactivatedEventHandler TextFrameDeactivated {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // The same pattern applies: Combine appends, and duplicates are kept in order of
                // subscription.
                this.c = ((_DTX4OLEEvents_TextFrameDeactivatedEventHandler)(System.Delegate.Combine(this.c, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.c = ((_DTX4OLEEvents_TextFrameDeactivatedEventHandler)(System.Delegate.Remove(this.c, value)));
            }
        }
        
        /// <summary>
        /// PageChanged Event Proxy
        /// </summary>
        public event System.EventHandler PageChanged {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // A plain EventHandler is used where the component's notification carries no
                // arguments of its own.
                this.d = ((System.EventHandler)(System.Delegate.Combine(this.d, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Remove drops only the last matching occurrence when a handler was added more
                // than once.
                this.d = ((System.EventHandler)(System.Delegate.Remove(this.d, value)));
            }
        }
        
        /// <summary>
        /// SectionChanged Event Proxy
        /// </summary>
        public event System.EventHandler SectionChanged {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.f = ((System.EventHandler)(System.Delegate.Combine(this.f, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.f = ((System.EventHandler)(System.Delegate.Remove(this.f, value)));
            }
        }
        
        /// <summary>
        /// SpellCheckText Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_SpellCheckTextEventHandler SpellCheckText {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // The cast back to the specific delegate type is needed because Delegate.Combine
                // returns the base Delegate type. Mixing in a handler of another delegate type
                // throws at Combine.
                this.g = ((_DTX4OLEEvents_SpellCheckTextEventHandler)(System.Delegate.Combine(this.g, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.g = ((_DTX4OLEEvents_SpellCheckTextEventHandler)(System.Delegate.Remove(this.g, value)));
            }
        }

        /// <summary>
        /// ContextMenuOpening Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ContextMenuOpeningEventHandler ContextMenuOpening {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Subscribing only stores the handler. Whether the component raises the
                // notification at all depends on the event sink wired to these fields.
                this.h = ((_DTX4OLEEvents_ContextMenuOpeningEventHandler)(System.Delegate.Combine(this.h, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.h = ((_DTX4OLEEvents_ContextMenuOpeningEventHandler)(System.Delegate.Remove(this.h, value)));
            }
        }
        
        /// <summary>
        /// ObjectSetData Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ObjectSetDataEventHandler ObjectSetData {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.i = ((_DTX4OLEEvents_ObjectSetDataEventHandler)(System.Delegate.Combine(this.i, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.i = ((_DTX4OLEEvents_ObjectSetDataEventHandler)(System.Delegate.Remove(this.i, value)));
            }
        }
        
        /// <summary>
        /// ObjectGethWnd Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ObjectGethWndEventHandler ObjectGethWnd {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // This follows the same synchronized Combine pattern as the other events. The lock
                // is taken on the control instance, so holding that lock elsewhere blocks
                // subscription.
                this.j = ((_DTX4OLEEvents_ObjectGethWndEventHandler)(System.Delegate.Combine(this.j, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.j = ((_DTX4OLEEvents_ObjectGethWndEventHandler)(System.Delegate.Remove(this.j, value)));
            }
        }
        
        /// <summary>
        /// ObjectScrollOut Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ObjectScrollOutEventHandler ObjectScrollOut {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.k = ((_DTX4OLEEvents_ObjectScrollOutEventHandler)(System.Delegate.Combine(this.k, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.k = ((_DTX4OLEEvents_ObjectScrollOutEventHandler)(System.Delegate.Remove(this.k, value)));
            }
        }
        
        /// <summary>
        /// AutoLink Event Proxy
        /// </summary>
        public event System.EventHandler AutoLink {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.l = ((System.EventHandler)(System.Delegate.Combine(this.l, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.l = ((System.EventHandler)(System.Delegate.Remove(this.l, value)));
            }
        }
        
        /// <summary>
        /// FieldEntered Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_FieldEnteredEventHandler FieldEntered {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Combine never changes a delegate in place. A raiser that copied the old value
                // keeps invoking the previous handler list.
                this.m = ((_DTX4OLEEvents_FieldEnteredEventHandler)(System.Delegate.Combine(this.m, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.m = ((_DTX4OLEEvents_FieldEnteredEventHandler)(System.Delegate.Remove(this.m, value)));
            }
        }
        
        /// <summary>
        /// FieldLeft Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_FieldLeftEventHandler FieldLeft {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Removing from a null backing field returns null, so unsubscribing before any
                // subscription is harmless.
                this.n = ((_DTX4OLEEvents_FieldLeftEventHandler)(System.Delegate.Combine(this.n, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.n = ((_DTX4OLEEvents_FieldLeftEventHandler)(System.Delegate.Remove(this.n, value)));
            }
        }
        
        /// <summary>
        /// HExpand Event Proxy
        /// </summary>
        public event System.EventHandler HExpand {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.o = ((System.EventHandler)(System.Delegate.Combine(this.o, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.o = ((System.EventHandler)(System.Delegate.Remove(this.o, value)));
            }
        }
        
        /// <summary>
        /// VExpand Event Proxy
        /// </summary>
        public event System.EventHandler VExpand {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.p = ((System.EventHandler)(System.Delegate.Combine(this.p, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.p = ((System.EventHandler)(System.Delegate.Remove(this.p, value)));
            }
        }
        
        /// <summary>
        /// Zoomed Event Proxy
        /// </summary>
        public event System.EventHandler Zoomed {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.q = ((System.EventHandler)(System.Delegate.Combine(this.q, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.q = ((System.EventHandler)(System.Delegate.Remove(this.q, value)));
            }
        }
        
        /// <summary>
        /// CharFormatChange Event Proxy
        /// </summary>
        public event System.EventHandler CharFormatChange {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.r = ((System.EventHandler)(System.Delegate.Combine(this.r, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.r = ((System.EventHandler)(System.Delegate.Remove(this.r, value)));
            }
        }
        
        /// <summary>
        /// PageFormatChange Event Proxy
        /// </summary>
        public event System.EventHandler PageFormatChange {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.s = ((System.EventHandler)(System.Delegate.Combine(this.s, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.s = ((System.EventHandler)(System.Delegate.Remove(this.s, value)));
            }
        }
        
        /// <summary>
        /// ParagraphChange Event Proxy
        /// </summary>
        public event System.EventHandler ParagraphChange {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.t = ((System.EventHandler)(System.Delegate.Combine(this.t, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.t = ((System.EventHandler)(System.Delegate.Remove(this.t, value)));
            }
        }
        
        /// <summary>
        /// ParagraphFormatChange Event Proxy
        /// </summary>
        public event System.EventHandler ParagraphFormatChange {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.u = ((System.EventHandler)(System.Delegate.Combine(this.u, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.u = ((System.EventHandler)(System.Delegate.Remove(this.u, value)));
            }
        }
        
        /// <summary>
        /// CaretOut Event Proxy
        /// </summary>
        public event System.EventHandler CaretOut {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // The caret notifications each use a separate field. Subscribing to one of them
                // does not subscribe to any of the others.
                this.v = ((System.EventHandler)(System.Delegate.Combine(this.v, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.v = ((System.EventHandler)(System.Delegate.Remove(this.v, value)));
            }
        }
        
        /// <summary>
        /// CaretOutLeft Event Proxy
        /// </summary>
        public event System.EventHandler CaretOutLeft {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.w = ((System.EventHandler)(System.Delegate.Combine(this.w, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.w = ((System.EventHandler)(System.Delegate.Remove(this.w, value)));
            }
        }
        
        /// <summary>
        /// CaretOutTop Event Proxy
        /// </summary>
        public event System.EventHandler CaretOutTop {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // The field name skips some letters in the sequence. Event to field pairing goes
                // by the code shown, not by alphabetical order.
                this.z = ((System.EventHandler)(System.Delegate.Combine(this.z, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.z = ((System.EventHandler)(System.Delegate.Remove(this.z, value)));
            }
        }
        
        /// <summary>
        /// CaretOutRight Event Proxy
        /// </summary>
        public event System.EventHandler CaretOutRight {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Field names continue with two letters after the single letters run out. Each
                // event still maps to exactly one field.
                this.aa = ((System.EventHandler)(System.Delegate.Combine(this.aa, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.aa = ((System.EventHandler)(System.Delegate.Remove(this.aa, value)));
            }
        }
        
        /// <summary>
        /// CaretOutBottom Event Proxy
        /// </summary>
        public event System.EventHandler CaretOutBottom {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ab = ((System.EventHandler)(System.Delegate.Combine(this.ab, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ab = ((System.EventHandler)(System.Delegate.Remove(this.ab, value)));
            }
        }
        
        /// <summary>
        /// AutoScroll Event Proxy
        /// </summary>
        public event System.EventHandler AutoScroll {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ac = ((System.EventHandler)(System.Delegate.Combine(this.ac, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ac = ((System.EventHandler)(System.Delegate.Remove(this.ac, value)));
            }
        }
        
        /// <summary>
        /// KeyStateChange Event Proxy
        /// </summary>
        public event System.EventHandler KeyStateChange {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ad = ((System.EventHandler)(System.Delegate.Combine(this.ad, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ad = ((System.EventHandler)(System.Delegate.Remove(this.ad, value)));
            }
        }
        
        /// <summary>
        /// ViewClicked Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ViewClickedEventHandler ViewClicked {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Handlers run in the order they were added, because Combine appends to the
                // invocation list.
                this.ae = ((_DTX4OLEEvents_ViewClickedEventHandler)(System.Delegate.Combine(this.ae, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ae = ((_DTX4OLEEvents_ViewClickedEventHandler)(System.Delegate.Remove(this.ae, value)));
            }
        }
        
        /// <summary>
        /// ViewWordDblClicked Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ViewWordDblClickedEventHandler ViewWordDblClicked {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.af = ((_DTX4OLEEvents_ViewWordDblClickedEventHandler)(System.Delegate.Combine(this.af, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.af = ((_DTX4OLEEvents_ViewWordDblClickedEventHandler)(System.Delegate.Remove(this.af, value)));
            }
        }
        
        /// <summary>
        /// TableCreated Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_TableCreatedEventHandler TableCreated {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ag = ((_DTX4OLEEvents_TableCreatedEventHandler)(System.Delegate.Combine(this.ag, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ag = ((_DTX4OLEEvents_TableCreatedEventHandler)(System.Delegate.Remove(this.ag, value)));
            }
        }
        
        /// <summary>
        /// TableDeleted Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_TableDeletedEventHandler TableDeleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ah = ((_DTX4OLEEvents_TableDeletedEventHandler)(System.Delegate.Combine(this.ah, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ah = ((_DTX4OLEEvents_TableDeletedEventHandler)(System.Delegate.Remove(this.ah, value)));
            }
        }
        
        /// <summary>
        /// HeaderFooterActivated Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_HeaderFooterActivatedEventHandler HeaderFooterActivated {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ai = ((_DTX4OLEEvents_HeaderFooterActivatedEventHandler)(System.Delegate.Combine(this.ai, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ai = ((_DTX4OLEEvents_HeaderFooterActivatedEventHandler)(System.Delegate.Remove(this.ai, value)));
            }
        }
        
        /// <summary>
        /// HeaderFooterDeactivated Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_HeaderFooterDeactivatedEventHandler HeaderFooterDeactivated {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.aj = ((_DTX4OLEEvents_HeaderFooterDeactivatedEventHandler)(System.Delegate.Combine(this.aj, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.aj = ((_DTX4OLEEvents_HeaderFooterDeactivatedEventHandler)(System.Delegate.Remove(this.aj, value)));
            }
        }
        
        /// <summary>
        /// FieldLinkClicked Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_FieldLinkClickedEventHandler FieldLinkClicked {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ak = ((_DTX4OLEEvents_FieldLinkClickedEventHandler)(System.Delegate.Combine(this.ak, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ak = ((_DTX4OLEEvents_FieldLinkClickedEventHandler)(System.Delegate.Remove(this.ak, value)));
            }
        }
        
        /// <summary>
        /// StyleListChanged Event Proxy
        /// </summary>
        public event System.EventHandler StyleListChanged {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.al = ((System.EventHandler)(System.Delegate.Combine(this.al, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.al = ((System.EventHandler)(System.Delegate.Remove(this.al, value)));
            }
        }
        
        /// <summary>
        /// StyleChangedEvent Event Proxy
        /// </summary>
        public event System.EventHandler StyleChangedEvent {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.am = ((System.EventHandler)(System.Delegate.Combine(this.am, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.am = ((System.EventHandler)(System.Delegate.Remove(this.am, value)));
            }
        }
        
        /// <summary>
        /// TableFormatChanged Event Proxy
        /// </summary>
        public event System.EventHandler TableFormatChanged {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.an = ((System.EventHandler)(System.Delegate.Combine(this.an, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.an = ((System.EventHandler)(System.Delegate.Remove(this.an, value)));
            }
        }
        
        /// <summary>
        /// XMLNotWellFormed Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_XMLNotWellFormedEventHandler XMLNotWellFormed {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Like every proxy here, a failing handler is not caught by these accessors.
                // Exception handling while raising is the raiser's concern.
                this.ao = ((_DTX4OLEEvents_XMLNotWellFormedEventHandler)(System.Delegate.Combine(this.ao, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ao = ((_DTX4OLEEvents_XMLNotWellFormedEventHandler)(System.Delegate.Remove(this.ao, value)));
            }
        }
        #endregion
    }
}
