/*
 * Forwards property reads and writes from Windows Forms code to the hosted text control's ocx
 * interface, and stores .NET handlers for that control's events. Every property accessor checks
 * that ocx is not null before doing anything. When ocx is null, it throws
 * AxHost.InvalidActiveXStateException, naming the property and whether a get or a set failed.
 * Event add and remove accessors only change per-event delegate fields, under a lock on this
 * instance, and never touch ocx. All these members share the ocx reference and those handler
 * fields.
 */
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
            // Read path used by every proxy below: check ocx, then return whatever ocx reports.
            // Nothing is cached here, so every read goes to ocx again and sees its current value.
            get {
                // A null ocx leaves nothing to forward to. Failing here gives a WinForms exception
                // that names the property, instead of a NullReferenceException from the forwarding
                // line.
                if ((this.ocx == null)) {
                    // ActiveXInvokeKind.PropertyGet marks the failure as a read. The string
                    // matches the public member name, so the message points at ObjectPosY as
                    // callers know it.
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ObjectPosY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The int comes back exactly as ocx returns it. There is no clamping, offset or
                // unit conversion in this proxy.
                return this.ocx.ObjectPosY;
            }
            // The write path mirrors the read path. The guard runs first, so a set on a control
            // without ocx fails before any value is used.
            set {
                if ((this.ocx == null)) {
                    // ActiveXInvokeKind.PropertySet separates a failed write from a failed read of
                    // the same property in the exception.
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ObjectPosY", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The value is handed on unchecked. Nothing here catches exceptions, so any error
                // thrown by ocx reaches the caller unchanged.
                this.ocx.ObjectPosY = value;
            }
        }
        
        /// <summary>
        /// AllowDrag Property Proxy
        /// </summary>
        [DispId(241)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool AllowDrag {
            // Same guard-then-forward shape as ObjectPosY, for a bool.
            // System.Windows.Forms.Control declares no AllowDrag member, so this proxy can keep
            // the name used on ocx.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AllowDrag", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The bool flag read from ocx is returned without any combination with Control
                // state.
                return this.ocx.AllowDrag;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AllowDrag", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Only ocx sees this flag. The inherited Control.AllowDrop is not touched by this
                // setter.
                this.ocx.AllowDrag = value;
            }
        }
        
        /// <summary>
        /// CtlAllowDrop Property Proxy
        /// </summary>
        [DispId(242)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CtlAllowDrop {
            // Public name CtlAllowDrop, forwarding to ocx.AllowDrop. Control already declares a
            // virtual bool AllowDrop, so reusing that name here would hide it. The prefix keeps
            // the two flags apart.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlAllowDrop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Reads the ocx flag, not base.AllowDrop. The two values can differ, because
                // neither accessor here updates the other.
                return this.ocx.AllowDrop;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlAllowDrop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Writing CtlAllowDrop changes only ocx.AllowDrop. Code that also wants WinForms
                // drop handling on the host must set AllowDrop separately.
                this.ocx.AllowDrop = value;
            }
        }
        
        /// <summary>
        /// EnableSpellChecking Property Proxy
        /// </summary>
        [DispId(247)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool EnableSpellChecking {
            // Bool proxy with the standard null check. The designer does not serialize it, because
            // of its Hidden visibility, so it must be set from code at run time.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableSpellChecking", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The flag is returned straight from ocx.
                return this.ocx.EnableSpellChecking;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableSpellChecking", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The new flag goes to ocx without a check. Any change in how the control behaves
                // comes from ocx, not from code in this setter.
                this.ocx.EnableSpellChecking = value;
            }
        }
        
        /// <summary>
        /// MisspelledWords Property Proxy
        /// </summary>
        [DispId(248)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int MisspelledWords {
            // Int proxy for MisspelledWords. The read is forwarded each time, so callers that need
            // a stable value within one operation should read it once into a local.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MisspelledWords", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // No range or sign check is applied to the returned int.
                return this.ocx.MisspelledWords;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MisspelledWords", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Writes are forwarded even though the name reads like a count. This proxy does
                // not block or validate them.
                this.ocx.MisspelledWords = value;
            }
        }
        
        /// <summary>
        /// MisspelledWordAtInputPos Property Proxy
        /// </summary>
        [DispId(252)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int MisspelledWordAtInputPos {
            // Int proxy following the same guard-then-forward pattern.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MisspelledWordAtInputPos", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The int from ocx is returned as is.
                return this.ocx.MisspelledWordAtInputPos;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MisspelledWordAtInputPos", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The assigned int goes to ocx with no bounds check in this code.
                this.ocx.MisspelledWordAtInputPos = value;
            }
        }
        
        /// <summary>
        /// TableCanMergeCells Property Proxy
        /// </summary>
        [DispId(256)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool TableCanMergeCells {
            // Bool proxy for TableCanMergeCells. Reading it makes one ocx call and caches nothing.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TableCanMergeCells", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The flag is passed through unchanged.
                return this.ocx.TableCanMergeCells;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TableCanMergeCells", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Assignments are forwarded to ocx as given.
                this.ocx.TableCanMergeCells = value;
            }
        }
        
        /// <summary>
        /// TableCanSplitCells Property Proxy
        /// </summary>
        [DispId(257)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool TableCanSplitCells {
            // Bool proxy for TableCanSplitCells, shaped like TableCanMergeCells. The two are read
            // and written independently.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TableCanSplitCells", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returns ocx's current flag.
                return this.ocx.TableCanSplitCells;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TableCanSplitCells", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwards the flag with no cross-check against TableCanMergeCells.
                this.ocx.TableCanSplitCells = value;
            }
        }
        
        /// <summary>
        /// SelectionViewMode Property Proxy
        /// </summary>
        [DispId(259)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short SelectionViewMode {
            // Short proxy, so values are limited to -32768..32767. A caller narrowing an int with
            // an unchecked cast can wrap: for example, (short)40000 gives -25536 before it reaches
            // ocx.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SelectionViewMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The 16-bit value from ocx is returned without widening or mapping.
                return this.ocx.SelectionViewMode;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SelectionViewMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Only the short value reaches ocx, so any narrowing from a wider type happens in
                // the caller.
                this.ocx.SelectionViewMode = value;
            }
        }
        
        /// <summary>
        /// ObjectTransparency Property Proxy
        /// </summary>
        [DispId(262)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short ObjectTransparency {
            // Short proxy for ObjectTransparency. The range -32768..32767 comes from the C# type,
            // not from any check here.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ObjectTransparency", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returned exactly as ocx reports it.
                return this.ocx.ObjectTransparency;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ObjectTransparency", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Negative or large values are forwarded as given. This setter performs no
                // clamping.
                this.ocx.ObjectTransparency = value;
            }
        }
        
        /// <summary>
        /// SectionRestartPageNumbering Property Proxy
        /// </summary>
        [DispId(265)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short SectionRestartPageNumbering {
            // Short proxy with the standard null guard for both directions.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SectionRestartPageNumbering", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Passes ocx's short value through.
                return this.ocx.SectionRestartPageNumbering;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SectionRestartPageNumbering", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwards the short to ocx without interpretation.
                this.ocx.SectionRestartPageNumbering = value;
            }
        }
        
        /// <summary>
        /// PermanentControlChars Property Proxy
        /// </summary>
        [DispId(266)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual Tx4oleLib.ControlCharConstants PermanentControlChars {
            // Typed as the interop enum Tx4oleLib.ControlCharConstants. C# lets any underlying
            // integer be cast to that enum, so values outside the declared names can still pass
            // through this proxy.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PermanentControlChars", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The enum value from ocx is returned without an Enum.IsDefined check.
                return this.ocx.PermanentControlChars;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PermanentControlChars", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // No validation of the enum value happens before it is forwarded.
                this.ocx.PermanentControlChars = value;
            }
        }
        
        /// <summary>
        /// CtlRightToLeft Property Proxy
        /// </summary>
        [DispId(271)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CtlRightToLeft {
            // Public name CtlRightToLeft, forwarding to ocx.RightToLeft. Control already declares
            // RightToLeft as a System.Windows.Forms.RightToLeft enum, while this one is a bool, so
            // the prefix avoids hiding the inherited property.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlRightToLeft", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returns the bool from ocx, which is separate from the inherited RightToLeft enum
                // value.
                return this.ocx.RightToLeft;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlRightToLeft", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Sets only ocx.RightToLeft. The WinForms RightToLeft setting of the host is not
                // changed, so the two can disagree unless both are set.
                this.ocx.RightToLeft = value;
            }
        }
        
        /// <summary>
        /// TextDirection Property Proxy
        /// </summary>
        [DispId(273)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual Tx4oleLib.TextDirectionConstants TextDirection {
            // Enum proxy of type Tx4oleLib.TextDirectionConstants with the usual null guard.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TextDirection", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returned without mapping to any WinForms type.
                return this.ocx.TextDirection;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TextDirection", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The enum value is forwarded unchecked.
                this.ocx.TextDirection = value;
            }
        }
        
        /// <summary>
        /// Locale Property Proxy
        /// </summary>
        [DispId(274)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int Locale {
            // Int proxy for Locale. Control has no member with this name, so no prefix is needed.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Locale", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The int from ocx is returned as is.
                return this.ocx.Locale;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Locale", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded to ocx. This setter does not check whether the number names an
                // installed locale.
                this.ocx.Locale = value;
            }
        }
        
        /// <summary>
        /// Justification Property Proxy
        /// </summary>
        [DispId(276)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual Tx4oleLib.JustificationConstants Justification {
            // Enum proxy of type Tx4oleLib.JustificationConstants.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Justification", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returned straight from ocx.
                return this.ocx.Justification;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Justification", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded with no conversion.
                this.ocx.Justification = value;
            }
        }
        
        /// <summary>
        /// ClipboardFormats Property Proxy
        /// </summary>
        [DispId(284)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual object ClipboardFormats {
            // Typed as object, so any value ocx returns, including null, reaches the caller
            // uncast. Callers must test its runtime type themselves.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ClipboardFormats", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // No unboxing or array conversion happens here. The caller receives the object
                // that ocx returns.
                return this.ocx.ClipboardFormats;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ClipboardFormats", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Any object, including null, is passed on. This proxy performs no type check.
                this.ocx.ClipboardFormats = value;
            }
        }
        
        /// <summary>
        /// PageCount Property Proxy
        /// </summary>
        [DispId(288)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short PageCount {
            // Short proxy, so counts above 32767 cannot be represented through this property.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PageCount", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The short from ocx is returned unchanged.
                return this.ocx.PageCount;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PageCount", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The setter forwards like every other proxy. Whether ocx accepts the write is up
                // to ocx.
                this.ocx.PageCount = value;
            }
        }
        
        /// <summary>
        /// ParagraphCount Property Proxy
        /// </summary>
        [DispId(289)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short ParagraphCount {
            // Short proxy for ParagraphCount, with the same 16-bit range as PageCount.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ParagraphCount", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Returned directly from ocx.
                return this.ocx.ParagraphCount;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ParagraphCount", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded as given.
                this.ocx.ParagraphCount = value;
            }
        }
        
        /// <summary>
        /// SupportedFonts Property Proxy
        /// </summary>
        [DispId(290)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string SupportedFonts {
            // String proxy with the standard null check on ocx. That check concerns ocx, not the
            // string value.
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SupportedFonts", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The string is returned as ocx gives it. Null is not turned into an empty string
                // here.
                return this.ocx.SupportedFonts;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SupportedFonts", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The assigned string, null included, is handed to ocx without trimming or
                // splitting.
                this.ocx.SupportedFonts = value;
            }
        }
        #endregion
        
        #region Event Proxies 
        
        /// <summary>
        /// ObjectRightClicked Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ObjectRightClickedEventHandler ObjectRightClicked {
            // MethodImplOptions.Synchronized on an instance accessor locks this object for the
            // call. Each add and remove on this class's events therefore runs one at a time, and
            // the read-combine-write of the field cannot lose a concurrent update.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Delegate.Combine treats a null field as empty, so the first add stores value
                // itself. Adding the same handler twice appends a second entry, and it will run
                // twice per invocation.
                this.objectRightClickedHandler = ((_DTX4OLEEvents_ObjectRightClickedEventHandler)(System.Delegate.Combine(this.objectRightClickedHandler, value)));
            }
            // The same lock guards remove, so a remove cannot interleave with an add on any event
            // of this instance.
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Delegate.Remove takes out the last matching occurrence. Removing the only
                // handler leaves null, and removing a handler that was never added leaves the
                // field unchanged.
                this.objectRightClickedHandler = ((_DTX4OLEEvents_ObjectRightClickedEventHandler)(System.Delegate.Remove(this.objectRightClickedHandler, value)));
            }
        }
        
        /// <summary>
        /// TextFrameActivated Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_TextFrameActivatedEventHandler TextFrameActivated {
            // Same locked accessor pattern, for a handler of the interop delegate type
            // _DTX4OLEEvents_TextFrameActivatedEventHandler.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // The cast is needed because Combine returns System.Delegate. Both operands have
                // the same delegate type, so the cast succeeds.
                this.textFrameActivatedHandler = ((_DTX4OLEEvents_TextFrameActivatedEventHandler)(System.Delegate.Combine(this.textFrameActivatedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // A null result from Remove casts to null without error, so removing the last
                // handler is fine.
                this.textFrameActivatedHandler = ((_DTX4OLEEvents_TextFrameActivatedEventHandler)(System.Delegate.Remove(this.textFrameActivatedHandler, value)));
            }
        }
        
        /// <summary>
        /// TextFrameDeactivated Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_TextFrameDeactivatedEventHandler TextFrameDeactivated {
            // Locked on this, like every accessor in this region.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends value to the current invocation list.
                this.textFrameDeactivatedHandler = ((_DTX4OLEEvents_TextFrameDeactivatedEventHandler)(System.Delegate.Combine(this.textFrameDeactivatedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes value from the list. The field returns to null once the list is empty.
                this.textFrameDeactivatedHandler = ((_DTX4OLEEvents_TextFrameDeactivatedEventHandler)(System.Delegate.Remove(this.textFrameDeactivatedHandler, value)));
            }
        }
        
        /// <summary>
        /// PageChanged Event Proxy
        /// </summary>
        public event System.EventHandler PageChanged {
            // Uses plain System.EventHandler, so handlers receive a sender and an EventArgs with
            // no event-specific data.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Combining keeps earlier handlers and adds value at the end of the invocation
                // order.
                this.pageChangedHandler = ((System.EventHandler)(System.Delegate.Combine(this.pageChangedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removal preserves the order of the handlers that remain.
                this.pageChangedHandler = ((System.EventHandler)(System.Delegate.Remove(this.pageChangedHandler, value)));
            }
        }
        
        /// <summary>
        /// SectionChanged Event Proxy
        /// </summary>
        public event System.EventHandler SectionChanged {
            // EventHandler-based proxy, locked on this like the others.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // A null value added here leaves the field as it was, because Combine ignores a
                // null operand.
                this.sectionChangedHandler = ((System.EventHandler)(System.Delegate.Combine(this.sectionChangedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // A null value removed here likewise changes nothing.
                this.sectionChangedHandler = ((System.EventHandler)(System.Delegate.Remove(this.sectionChangedHandler, value)));
            }
        }
        
        /// <summary>
        /// SpellCheckText Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_SpellCheckTextEventHandler SpellCheckText {
            // Uses the interop delegate type _DTX4OLEEvents_SpellCheckTextEventHandler, so
            // handlers get that delegate's specific parameters rather than EventArgs.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Combine builds a new delegate and assigns it. The previous list object is not
                // modified, so code holding it keeps the old handlers.
                this.spellCheckTextHandler = ((_DTX4OLEEvents_SpellCheckTextEventHandler)(System.Delegate.Combine(this.spellCheckTextHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Remove also returns a new list and leaves any copy taken earlier intact.
                this.spellCheckTextHandler = ((_DTX4OLEEvents_SpellCheckTextEventHandler)(System.Delegate.Remove(this.spellCheckTextHandler, value)));
            }
        }

        /// <summary>
        /// ContextMenuOpening Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ContextMenuOpeningEventHandler ContextMenuOpening {
            // Locked accessor for _DTX4OLEEvents_ContextMenuOpeningEventHandler. It is separate
            // from any ContextMenu or ContextMenuStrip handling on the inherited Control.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Adds value to the stored list.
                this.contextMenuOpeningHandler = ((_DTX4OLEEvents_ContextMenuOpeningEventHandler)(System.Delegate.Combine(this.contextMenuOpeningHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes value from the stored list.
                this.contextMenuOpeningHandler = ((_DTX4OLEEvents_ContextMenuOpeningEventHandler)(System.Delegate.Remove(this.contextMenuOpeningHandler, value)));
            }
        }
        
        /// <summary>
        /// ObjectSetData Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ObjectSetDataEventHandler ObjectSetData {
            // Typed handler list for ObjectSetData, kept in its own field.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // The first add stores value itself, and later adds append.
                this.objectSetDataHandler = ((_DTX4OLEEvents_ObjectSetDataEventHandler)(System.Delegate.Combine(this.objectSetDataHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removing the last handler leaves null in the field.
                this.objectSetDataHandler = ((_DTX4OLEEvents_ObjectSetDataEventHandler)(System.Delegate.Remove(this.objectSetDataHandler, value)));
            }
        }
        
        /// <summary>
        /// ObjectGethWnd Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ObjectGethWndEventHandler ObjectGethWnd {
            // Locked accessor for the interop ObjectGethWnd delegate type.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends under the instance lock.
                this.objectGethWndHandler = ((_DTX4OLEEvents_ObjectGethWndEventHandler)(System.Delegate.Combine(this.objectGethWndHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes under the instance lock.
                this.objectGethWndHandler = ((_DTX4OLEEvents_ObjectGethWndEventHandler)(System.Delegate.Remove(this.objectGethWndHandler, value)));
            }
        }
        
        /// <summary>
        /// ObjectScrollOut Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ObjectScrollOutEventHandler ObjectScrollOut {
            // Proxy for ObjectScrollOut, with the same field-update pattern.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Adds to the ObjectScrollOut list only.
                this.objectScrollOutHandler = ((_DTX4OLEEvents_ObjectScrollOutEventHandler)(System.Delegate.Combine(this.objectScrollOutHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from the ObjectScrollOut list only.
                this.objectScrollOutHandler = ((_DTX4OLEEvents_ObjectScrollOutEventHandler)(System.Delegate.Remove(this.objectScrollOutHandler, value)));
            }
        }
        
        /// <summary>
        /// AutoLink Event Proxy
        /// </summary>
        public event System.EventHandler AutoLink {
            // Plain EventHandler proxy. Its name does not conflict with any Control event.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends value to the AutoLink list.
                this.autoLinkHandler = ((System.EventHandler)(System.Delegate.Combine(this.autoLinkHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Drops value from the AutoLink list.
                this.autoLinkHandler = ((System.EventHandler)(System.Delegate.Remove(this.autoLinkHandler, value)));
            }
        }
        
        /// <summary>
        /// FieldEntered Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_FieldEnteredEventHandler FieldEntered {
            // Typed proxy for FieldEntered. It is paired by name with FieldLeft, but each uses its
            // own field and lock-protected update.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Adding here does not subscribe to FieldLeft.
                this.fieldEnteredHandler = ((_DTX4OLEEvents_FieldEnteredEventHandler)(System.Delegate.Combine(this.fieldEnteredHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removing here does not affect FieldLeft.
                this.fieldEnteredHandler = ((_DTX4OLEEvents_FieldEnteredEventHandler)(System.Delegate.Remove(this.fieldEnteredHandler, value)));
            }
        }
        
        /// <summary>
        /// FieldLeft Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_FieldLeftEventHandler FieldLeft {
            // Separate typed list for FieldLeft.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends value to fieldLeftHandler.
                this.fieldLeftHandler = ((_DTX4OLEEvents_FieldLeftEventHandler)(System.Delegate.Combine(this.fieldLeftHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes value from fieldLeftHandler.
                this.fieldLeftHandler = ((_DTX4OLEEvents_FieldLeftEventHandler)(System.Delegate.Remove(this.fieldLeftHandler, value)));
            }
        }
        
        /// <summary>
        /// HExpand Event Proxy
        /// </summary>
        public event System.EventHandler HExpand {
            // EventHandler proxy for HExpand, stored apart from VExpand.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to hExpandHandler.
                this.hExpandHandler = ((System.EventHandler)(System.Delegate.Combine(this.hExpandHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from hExpandHandler.
                this.hExpandHandler = ((System.EventHandler)(System.Delegate.Remove(this.hExpandHandler, value)));
            }
        }
        
        /// <summary>
        /// VExpand Event Proxy
        /// </summary>
        public event System.EventHandler VExpand {
            // EventHandler proxy for VExpand.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to vExpandHandler.
                this.vExpandHandler = ((System.EventHandler)(System.Delegate.Combine(this.vExpandHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from vExpandHandler.
                this.vExpandHandler = ((System.EventHandler)(System.Delegate.Remove(this.vExpandHandler, value)));
            }
        }
        
        /// <summary>
        /// Zoomed Event Proxy
        /// </summary>
        public event System.EventHandler Zoomed {
            // EventHandler proxy for Zoomed.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to zoomedHandler.
                this.zoomedHandler = ((System.EventHandler)(System.Delegate.Combine(this.zoomedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from zoomedHandler.
                this.zoomedHandler = ((System.EventHandler)(System.Delegate.Remove(this.zoomedHandler, value)));
            }
        }
        
        /// <summary>
        /// CharFormatChange Event Proxy
        /// </summary>
        public event System.EventHandler CharFormatChange {
            // EventHandler proxy. Handlers must read any new formatting from the properties, since
            // EventArgs carries none.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to charFormatChangeHandler.
                this.charFormatChangeHandler = ((System.EventHandler)(System.Delegate.Combine(this.charFormatChangeHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from charFormatChangeHandler.
                this.charFormatChangeHandler = ((System.EventHandler)(System.Delegate.Remove(this.charFormatChangeHandler, value)));
            }
        }
        
        /// <summary>
        /// PageFormatChange Event Proxy
        /// </summary>
        public event System.EventHandler PageFormatChange {
            // EventHandler proxy for PageFormatChange.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to pageFormatChangeHandler.
                this.pageFormatChangeHandler = ((System.EventHandler)(System.Delegate.Combine(this.pageFormatChangeHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from pageFormatChangeHandler.
                this.pageFormatChangeHandler = ((System.EventHandler)(System.Delegate.Remove(this.pageFormatChangeHandler, value)));
            }
        }
        
        /// <summary>
        /// ParagraphChange Event Proxy
        /// </summary>
        public event System.EventHandler ParagraphChange {
            // ParagraphChange and ParagraphFormatChange are two distinct events with separate
            // fields.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to paragraphChangeHandler.
                this.paragraphChangeHandler = ((System.EventHandler)(System.Delegate.Combine(this.paragraphChangeHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from paragraphChangeHandler.
                this.paragraphChangeHandler = ((System.EventHandler)(System.Delegate.Remove(this.paragraphChangeHandler, value)));
            }
        }
        
        /// <summary>
        /// ParagraphFormatChange Event Proxy
        /// </summary>
        public event System.EventHandler ParagraphFormatChange {
            // Proxy for ParagraphFormatChange.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to paragraphFormatChangeHandler.
                this.paragraphFormatChangeHandler = ((System.EventHandler)(System.Delegate.Combine(this.paragraphFormatChangeHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from paragraphFormatChangeHandler.
                this.paragraphFormatChangeHandler = ((System.EventHandler)(System.Delegate.Remove(this.paragraphFormatChangeHandler, value)));
            }
        }
        
        /// <summary>
        /// CaretOut Event Proxy
        /// </summary>
        public event System.EventHandler CaretOut {
            // CaretOut and the four directional CaretOut events each keep their own list.
            // Subscribing to one does not subscribe to the others.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to caretOutHandler.
                this.caretOutHandler = ((System.EventHandler)(System.Delegate.Combine(this.caretOutHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from caretOutHandler.
                this.caretOutHandler = ((System.EventHandler)(System.Delegate.Remove(this.caretOutHandler, value)));
            }
        }
        
        /// <summary>
        /// CaretOutLeft Event Proxy
        /// </summary>
        public event System.EventHandler CaretOutLeft {
            // Proxy for CaretOutLeft.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to caretOutLeftHandler.
                this.caretOutLeftHandler = ((System.EventHandler)(System.Delegate.Combine(this.caretOutLeftHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from caretOutLeftHandler.
                this.caretOutLeftHandler = ((System.EventHandler)(System.Delegate.Remove(this.caretOutLeftHandler, value)));
            }
        }
        
        /// <summary>
        /// CaretOutTop Event Proxy
        /// </summary>
        public event System.EventHandler CaretOutTop {
            // Proxy for CaretOutTop.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to caretOutTopHandler.
                this.caretOutTopHandler = ((System.EventHandler)(System.Delegate.Combine(this.caretOutTopHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from caretOutTopHandler.
                this.caretOutTopHandler = ((System.EventHandler)(System.Delegate.Remove(this.caretOutTopHandler, value)));
            }
        }
        
        /// <summary>
        /// CaretOutRight Event Proxy
        /// </summary>
        public event System.EventHandler CaretOutRight {
            // Proxy for CaretOutRight.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to caretOutRightHandler.
                this.caretOutRightHandler = ((System.EventHandler)(System.Delegate.Combine(this.caretOutRightHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from caretOutRightHandler.
                this.caretOutRightHandler = ((System.EventHandler)(System.Delegate.Remove(this.caretOutRightHandler, value)));
            }
        }
        
        /// <summary>
        /// CaretOutBottom Event Proxy
        /// </summary>
        public event System.EventHandler CaretOutBottom {
            // Proxy for CaretOutBottom.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to caretOutBottomHandler.
                this.caretOutBottomHandler = ((System.EventHandler)(System.Delegate.Combine(this.caretOutBottomHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from caretOutBottomHandler.
                this.caretOutBottomHandler = ((System.EventHandler)(System.Delegate.Remove(this.caretOutBottomHandler, value)));
            }
        }
        
        /// <summary>
        /// AutoScroll Event Proxy
        /// </summary>
        public event System.EventHandler AutoScroll {
            // Event named AutoScroll. It has the same name as the inherited
            // ScrollableControl.AutoScroll property, but it is an event, not a property.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to autoScrollHandler.
                this.autoScrollHandler = ((System.EventHandler)(System.Delegate.Combine(this.autoScrollHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from autoScrollHandler.
                this.autoScrollHandler = ((System.EventHandler)(System.Delegate.Remove(this.autoScrollHandler, value)));
            }
        }
        
        /// <summary>
        /// KeyStateChange Event Proxy
        /// </summary>
        public event System.EventHandler KeyStateChange {
            // EventHandler proxy for KeyStateChange.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to keyStateChangeHandler.
                this.keyStateChangeHandler = ((System.EventHandler)(System.Delegate.Combine(this.keyStateChangeHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from keyStateChangeHandler.
                this.keyStateChangeHandler = ((System.EventHandler)(System.Delegate.Remove(this.keyStateChangeHandler, value)));
            }
        }
        
        /// <summary>
        /// ViewClicked Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ViewClickedEventHandler ViewClicked {
            // Typed proxy for ViewClicked. It is distinct from the inherited Control.Click event.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to viewClickedHandler.
                this.viewClickedHandler = ((_DTX4OLEEvents_ViewClickedEventHandler)(System.Delegate.Combine(this.viewClickedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from viewClickedHandler.
                this.viewClickedHandler = ((_DTX4OLEEvents_ViewClickedEventHandler)(System.Delegate.Remove(this.viewClickedHandler, value)));
            }
        }
        
        /// <summary>
        /// ViewWordDblClicked Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_ViewWordDblClickedEventHandler ViewWordDblClicked {
            // Typed proxy for ViewWordDblClicked. It is distinct from Control.DoubleClick.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to viewWordDblClickedHandler.
                this.viewWordDblClickedHandler = ((_DTX4OLEEvents_ViewWordDblClickedEventHandler)(System.Delegate.Combine(this.viewWordDblClickedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from viewWordDblClickedHandler.
                this.viewWordDblClickedHandler = ((_DTX4OLEEvents_ViewWordDblClickedEventHandler)(System.Delegate.Remove(this.viewWordDblClickedHandler, value)));
            }
        }
        
        /// <summary>
        /// TableCreated Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_TableCreatedEventHandler TableCreated {
            // Typed proxy for TableCreated. Its partner TableDeleted uses a separate field.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to tableCreatedHandler.
                this.tableCreatedHandler = ((_DTX4OLEEvents_TableCreatedEventHandler)(System.Delegate.Combine(this.tableCreatedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from tableCreatedHandler.
                this.tableCreatedHandler = ((_DTX4OLEEvents_TableCreatedEventHandler)(System.Delegate.Remove(this.tableCreatedHandler, value)));
            }
        }
        
        /// <summary>
        /// TableDeleted Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_TableDeletedEventHandler TableDeleted {
            // Typed proxy for TableDeleted.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to tableDeletedHandler.
                this.tableDeletedHandler = ((_DTX4OLEEvents_TableDeletedEventHandler)(System.Delegate.Combine(this.tableDeletedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from tableDeletedHandler.
                this.tableDeletedHandler = ((_DTX4OLEEvents_TableDeletedEventHandler)(System.Delegate.Remove(this.tableDeletedHandler, value)));
            }
        }
        
        /// <summary>
        /// HeaderFooterActivated Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_HeaderFooterActivatedEventHandler HeaderFooterActivated {
            // Typed proxy for HeaderFooterActivated, paired with HeaderFooterDeactivated.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to headerFooterActivatedHandler.
                this.headerFooterActivatedHandler = ((_DTX4OLEEvents_HeaderFooterActivatedEventHandler)(System.Delegate.Combine(this.headerFooterActivatedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from headerFooterActivatedHandler.
                this.headerFooterActivatedHandler = ((_DTX4OLEEvents_HeaderFooterActivatedEventHandler)(System.Delegate.Remove(this.headerFooterActivatedHandler, value)));
            }
        }
        
        /// <summary>
        /// HeaderFooterDeactivated Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_HeaderFooterDeactivatedEventHandler HeaderFooterDeactivated {
            // Typed proxy for HeaderFooterDeactivated.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to headerFooterDeactivatedHandler.
                this.headerFooterDeactivatedHandler = ((_DTX4OLEEvents_HeaderFooterDeactivatedEventHandler)(System.Delegate.Combine(this.headerFooterDeactivatedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from headerFooterDeactivatedHandler.
                this.headerFooterDeactivatedHandler = ((_DTX4OLEEvents_HeaderFooterDeactivatedEventHandler)(System.Delegate.Remove(this.headerFooterDeactivatedHandler, value)));
            }
        }
        
        /// <summary>
        /// FieldLinkClicked Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_FieldLinkClickedEventHandler FieldLinkClicked {
            // Typed proxy for FieldLinkClicked.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to fieldLinkClickedHandler.
                this.fieldLinkClickedHandler = ((_DTX4OLEEvents_FieldLinkClickedEventHandler)(System.Delegate.Combine(this.fieldLinkClickedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from fieldLinkClickedHandler.
                this.fieldLinkClickedHandler = ((_DTX4OLEEvents_FieldLinkClickedEventHandler)(System.Delegate.Remove(this.fieldLinkClickedHandler, value)));
            }
        }
        
        /// <summary>
        /// StyleListChanged Event Proxy
        /// </summary>
        public event System.EventHandler StyleListChanged {
            // EventHandler proxy for StyleListChanged.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to styleListChangedHandler.
                this.styleListChangedHandler = ((System.EventHandler)(System.Delegate.Combine(this.styleListChangedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from styleListChangedHandler.
                this.styleListChangedHandler = ((System.EventHandler)(System.Delegate.Remove(this.styleListChangedHandler, value)));
            }
        }
        
        /// <summary>
        /// StyleChangedEvent Event Proxy
        /// </summary>
        public event System.EventHandler StyleChangedEvent {
            // Named StyleChangedEvent because Control already declares a StyleChanged event. The
            // suffix keeps this one from hiding it.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Adds only to styleChangedEventHandler. Handlers on the inherited StyleChanged
                // are unaffected.
                this.styleChangedEventHandler = ((System.EventHandler)(System.Delegate.Combine(this.styleChangedEventHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes only from styleChangedEventHandler.
                this.styleChangedEventHandler = ((System.EventHandler)(System.Delegate.Remove(this.styleChangedEventHandler, value)));
            }
        }
        
        /// <summary>
        /// TableFormatChanged Event Proxy
        /// </summary>
        public event System.EventHandler TableFormatChanged {
            // EventHandler proxy for TableFormatChanged.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to tableFormatChangedHandler.
                this.tableFormatChangedHandler = ((System.EventHandler)(System.Delegate.Combine(this.tableFormatChangedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from tableFormatChangedHandler.
                this.tableFormatChangedHandler = ((System.EventHandler)(System.Delegate.Remove(this.tableFormatChangedHandler, value)));
            }
        }
        
        /// <summary>
        /// XMLNotWellFormed Event Proxy
        /// </summary>
        public event _DTX4OLEEvents_XMLNotWellFormedEventHandler XMLNotWellFormed {
            // Typed proxy for XMLNotWellFormed. Its field uses the lower-case prefix xml.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                // Appends to xmlNotWellFormedHandler under the instance lock.
                this.xmlNotWellFormedHandler = ((_DTX4OLEEvents_XMLNotWellFormedEventHandler)(System.Delegate.Combine(this.xmlNotWellFormedHandler, value)));
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                // Removes from xmlNotWellFormedHandler. The field is left null once no handler
                // remains.
                this.xmlNotWellFormedHandler = ((_DTX4OLEEvents_XMLNotWellFormedEventHandler)(System.Delegate.Remove(this.xmlNotWellFormedHandler, value)));
            }
        }
        #endregion
    }
}
