/*
 * Wraps an ActiveX text-editing control for Windows Forms by forwarding each public method to the
 * ocx interface reference held by this AxHost subclass. Every method takes the same two steps: it
 * throws AxHost.InvalidActiveXStateException, naming itself and MethodInvoke, while ocx is null,
 * and otherwise passes its arguments through and returns the control's result. Overloads that
 * leave out optional COM parameters call through reflection on Tx4oleLib._DTX4OLE and fill the
 * gaps with Missing.Value. The only result reshaped on the way out is the display colour, which is
 * turned from a packed OLE colour into System.Drawing.Color.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
namespace AxTx4oleLib 
{
	public partial class AxTXTextControl : AxHost
	{
		/// <summary>
		/// Events that host code subscribes to. Those typed System.EventHandler carry only sender
		/// and EventArgs, while those using the _DTX4OLEEvents_ delegate types carry whatever
		/// argument types those delegates define.
		/// </summary>
		public event _DTX4OLEEvents_XMLInvalidEventHandler XMLInvalid;
		public event System.EventHandler Change;
		public event System.EventHandler DblClick;
		public event System.EventHandler HScroll;
		public event System.EventHandler VScroll;
		public event System.EventHandler PosChange;
		public event System.EventHandler MoveEvent;
		public event System.EventHandler SizeEvent;
		public event _DTX4OLEEvents_KeyDownEventHandler KeyDownEvent;
		public event _DTX4OLEEvents_KeyPressEventHandler KeyPressEvent;
		public event _DTX4OLEEvents_KeyUpEventHandler KeyUpEvent;
		public event _DTX4OLEEvents_MouseDownEventHandler MouseDownEvent;
		public event _DTX4OLEEvents_MouseMoveEventHandler MouseMoveEvent;
		public event _DTX4OLEEvents_MouseUpEventHandler MouseUpEvent;
		public event _DTX4OLEEvents_FieldChangedEventHandler FieldChanged;
		public event _DTX4OLEEvents_FieldClickedEventHandler FieldClicked;
		public event _DTX4OLEEvents_FieldCreatedEventHandler FieldCreated;
		public event _DTX4OLEEvents_FieldDblClickedEventHandler FieldDblClicked;
		public event _DTX4OLEEvents_FieldDeletedEventHandler FieldDeleted;
		public event _DTX4OLEEvents_FieldSetCursorEventHandler FieldSetCursor;
		public event _DTX4OLEEvents_ObjectClickedEventHandler ObjectClicked;
		public event _DTX4OLEEvents_ObjectMovedEventHandler ObjectMoved;
		public event _DTX4OLEEvents_ObjectSizedEventHandler ObjectSized;
		public event System.EventHandler ClickEvent;
		public event _DTX4OLEEvents_ObjectDblClickedEventHandler ObjectDblClicked;
		public event _DTX4OLEEvents_ErrorEventHandler Error;
		public event _DTX4OLEEvents_ObjectDeletedEventHandler ObjectDeleted;
		public event _DTX4OLEEvents_ObjectCreatedEventHandler ObjectCreated;
		public event System.EventHandler ConnectTools;
		public event _DTX4OLEEvents_ObjectSetZoomEventHandler ObjectSetZoom;
		public event _DTX4OLEEvents_ObjectGetZoomEventHandler ObjectGetZoom;
		public event _DTX4OLEEvents_ObjectPrintEventHandler ObjectPrint;
		public event _DTX4OLEEvents_ObjectGetDataEventHandler ObjectGetData;
		/// <summary>
		/// The null check comes first, so a call made while ocx is null fails with an exception
		/// that names the member instead of a NullReferenceException. Every wrapper below repeats
		/// this guard before touching ocx.
		/// </summary>
		public virtual bool SectionSelect(int number)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("SectionSelect", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.SectionSelect(number);
		}
		/// <summary>
		/// The format code is passed as an Int16, so only values from -32768 to 32767 can reach the
		/// control.
		/// </summary>
		public virtual bool Paste(System.Int16 format)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("Paste", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.Paste(format);
		}
		/// <summary>
		/// Going through MethodInfo.Invoke lets the three trailing optional parameters be passed as
		/// Missing.Value, which COM interop treats as omitted, so the control applies its own
		/// defaults. Exceptions raised by the control arrive wrapped in TargetInvocationException,
		/// and the boxed result must be an int or the unboxing cast throws InvalidCastException.
		/// </summary>
		public virtual int Append(string fileName)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("Append", AxHost.ActiveXInvokeKind.MethodInvoke);
			object[] args;
			System.Type type = typeof(Tx4oleLib._DTX4OLE);
			System.Reflection.MethodInfo method = type.GetMethod("Append");
			args = new object[] { fileName, System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value };
			return (int)method.Invoke(ocx, args);
		}
		/// <summary>
		/// The three optional parameters are typed object, so a caller can still pass Missing.Value
		/// for any one of them and supply the rest.
		/// </summary>
		public virtual int Append(string fileName, object offset, object format, object appendSettings)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("Append", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.Append(fileName, offset, format, appendSettings);
		}
		/// <summary>
		/// Same reflection route as the short Append, with two trailing optional parameters sent as
		/// Missing.Value. The result is unboxed as bool.
		/// </summary>
		public virtual bool AppendFromMemory(object dataBuffer)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("AppendFromMemory", AxHost.ActiveXInvokeKind.MethodInvoke);
			object[] args;
			System.Type type = typeof(Tx4oleLib._DTX4OLE);
			System.Reflection.MethodInfo method = type.GetMethod("AppendFromMemory");
			args = new object[] { dataBuffer, System.Reflection.Missing.Value, System.Reflection.Missing.Value };
			return (bool)method.Invoke(ocx, args);
		}
		/// <summary>
		/// dataBuffer, format and appendSettings reach the control unchanged as objects, so their
		/// element types are not checked here.
		/// </summary>
		public virtual bool AppendFromMemory(object dataBuffer, object format, object appendSettings)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("AppendFromMemory", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.AppendFromMemory(dataBuffer, format, appendSettings);
		}
		/// <summary>
		/// The rectangle comes back as an untyped object, so callers have to cast it to whatever
		/// the control returns. The @ prefix only lets the C# keyword char serve as a parameter
		/// name.
		/// </summary>
		public virtual object GetCharRect(int @char)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("GetCharRect", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.GetCharRect(@char);
		}
		public virtual object GetCaretRect()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("GetCaretRect", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.GetCaretRect();
		}
		public virtual bool ParagraphSelect(int number)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("ParagraphSelect", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.ParagraphSelect(number);
		}
		public virtual void InsertSymbolDialog()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("InsertSymbolDialog", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.InsertSymbolDialog();
		}
		public virtual void AboutBox()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("AboutBox", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.AboutBox();
		}
		/// <summary>
		/// Takes an int user id but returns an Int16 object identifier, so the two id spaces have
		/// different ranges.
		/// </summary>
		public virtual System.Int16 ObjectGetFromUserId(int objectUserId)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("ObjectGetFromUserId", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.ObjectGetFromUserId(objectUserId);
		}
		/// <summary>
		/// The UInt32 is cast to int without a check. Values above int.MaxValue wrap to negative
		/// numbers, which FromOle reads as system-colour references. For example, 0x000000FF has
		/// its red byte in the low position and converts to a Color with R=255, G=0 and B=0.
		/// </summary>
		public virtual System.Drawing.Color get_DisplayColor(Tx4oleLib.TextControlColor index)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_DisplayColor", AxHost.ActiveXInvokeKind.MethodInvoke);
			System.UInt32 ret = ocx.get_DisplayColor(index);
			return System.Drawing.ColorTranslator.FromOle((int)ret);
		}
		/// <summary>
		/// Unlike the getter, this setter takes the raw packed UInt32 rather than a Color. To
		/// round-trip a Color, convert it with ColorTranslator.ToOle and cast the result to UInt32.
		/// </summary>
		public virtual void set_DisplayColor(Tx4oleLib.TextControlColor index, System.UInt32 param0)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("set_DisplayColor", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.set_DisplayColor(index, param0);
		}
		public virtual bool GrowFont()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("GrowFont", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.GrowFont();
		}
		public virtual bool ShrinkFont()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("ShrinkFont", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.ShrinkFont();
		}
		public virtual bool IncreaseIndent()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("IncreaseIndent", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.IncreaseIndent();
		}
		public virtual bool DecreaseIndent()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("DecreaseIndent", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.DecreaseIndent();
		}
		/// <summary>
		/// Pairs with get_MisspelledWordLength below. For the same number, the word covers
		/// positions from start up to start plus length.
		/// </summary>
		public virtual int get_MisspelledWordStart(int number)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_MisspelledWordStart", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_MisspelledWordStart(number);
		}
		public virtual int get_MisspelledWordLength(int number)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_MisspelledWordLength", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_MisspelledWordLength(number);
		}
		/// <summary>
		/// The number and the replacement text are forwarded together, and the bool result is
		/// whatever the control reports.
		/// </summary>
		public virtual bool MisspelledWordDelete(int number, string correctedText)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("MisspelledWordDelete", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.MisspelledWordDelete(number, correctedText);
		}
		/// <summary>
		/// The page image comes back as an untyped object, and content picks the variant through a
		/// PictureContentConstants value.
		/// </summary>
		public virtual object get_PageImage(int number, Tx4oleLib.PictureContentConstants content)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_PageImage", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_PageImage(number, content);
		}
		public virtual bool TableMergeCells()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("TableMergeCells", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.TableMergeCells();
		}
		public virtual bool TableSplitCells()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("TableSplitCells", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.TableSplitCells();
		}
		/// <summary>
		/// tableId, row and column are Int16 here, while TableCellSelect and TableSelectCells take
		/// int rows and columns. Indexes above 32767 can therefore be selected but not read or
		/// written through this pair.
		/// </summary>
		public virtual string get_TableCellData(System.Int16 tableId, System.Int16 row, System.Int16 column)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_TableCellData", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_TableCellData(tableId, row, column);
		}
		/// <summary>
		/// The setter counterpart of get_TableCellData. param0 is the text that will be stored in
		/// the cell.
		/// </summary>
		public virtual void set_TableCellData(System.Int16 tableId, System.Int16 row, System.Int16 column, string param0)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("set_TableCellData", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.set_TableCellData(tableId, row, column, param0);
		}
		public virtual object get_PageBorderAttribute(Tx4oleLib.PageBorderAttributeConstants attribute)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_PageBorderAttribute", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_PageBorderAttribute(attribute);
		}
		public virtual void set_PageBorderAttribute(Tx4oleLib.PageBorderAttributeConstants attribute, object param0)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("set_PageBorderAttribute", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.set_PageBorderAttribute(attribute, param0);
		}
		public virtual bool ObjectChangeZOrder(Tx4oleLib.ZOrderConstants zOrder)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("ObjectChangeZOrder", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.ObjectChangeZOrder(zOrder);
		}
		/// <summary>
		/// Sends the single optional tableId as Missing.Value through reflection, so the control
		/// picks its own default. The boxed result must be an Int16, or the cast throws
		/// InvalidCastException.
		/// </summary>
		public virtual System.Int16 TableInsertDialog()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("TableInsertDialog", AxHost.ActiveXInvokeKind.MethodInvoke);
			object[] args;
			System.Type type = typeof(Tx4oleLib._DTX4OLE);
			System.Reflection.MethodInfo method = type.GetMethod("TableInsertDialog");
			args = new object[] { System.Reflection.Missing.Value };
			return (System.Int16)method.Invoke(ocx, args);
		}
		/// <summary>
		/// tableId is typed object, so Missing.Value can also be passed here, which matches the
		/// reflection overload above.
		/// </summary>
		public virtual System.Int16 TableInsertDialog(object tableId)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("TableInsertDialog", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.TableInsertDialog(tableId);
		}
		public virtual bool PageNumberDialog(System.Int16 fieldId)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("PageNumberDialog", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.PageNumberDialog(fieldId);
		}
		public virtual void PrintDialog(string docName)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("PrintDialog", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.PrintDialog(docName);
		}
		/// <summary>
		/// The table id is an Int16 while row and column are ints, and the arguments keep that
		/// order when forwarded.
		/// </summary>
		public virtual bool TableCellSelect(System.Int16 tableId, int row, int column)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("TableCellSelect", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.TableCellSelect(tableId, row, column);
		}
		/// <summary>
		/// row and column are passed by reference, so their values on return are the ones the
		/// control wrote. The Int16 result is the table identifier.
		/// </summary>
		public virtual System.Int16 TableFromSelection(ref int row, ref int column)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("TableFromSelection", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.TableFromSelection(ref row, ref column);
		}
		public virtual bool TableDelete(System.Int16 tableId)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("TableDelete", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.TableDelete(tableId);
		}
		public virtual bool LocaleDialog()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("LocaleDialog", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.LocaleDialog();
		}
		public virtual bool ChangeTextDirection(Tx4oleLib.TextDirectionConstants textDirection)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("ChangeTextDirection", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.ChangeTextDirection(textDirection);
		}
		/// <summary>
		/// The two corner cells are forwarded in the order start row, start column, end row, end
		/// column, so swapping arguments changes the block being selected.
		/// </summary>
		public virtual bool TableSelectCells(System.Int16 tableId, int startRow, int startColumn, int endRow, int endColumn)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("TableSelectCells", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.TableSelectCells(tableId, startRow, startColumn, endRow, endColumn);
		}
		/// <summary>
		/// Pairs with get_PageLength, and together they give the text range of a page number the
		/// same way as the misspelled-word pair.
		/// </summary>
		public virtual int get_PageStart(int number)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_PageStart", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_PageStart(number);
		}
		public virtual int get_PageLength(int number)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_PageLength", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_PageLength(number);
		}
		public virtual bool PageSelect(int number)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("PageSelect", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.PageSelect(number);
		}
		/// <summary>
		/// Pairs with get_SectionLength, so a section's span runs from this start for that length,
		/// in the same way as pages.
		/// </summary>
		public virtual int get_SectionStart(int number)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_SectionStart", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_SectionStart(number);
		}
		public virtual int get_SectionLength(int number)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_SectionLength", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_SectionLength(number);
		}
		/// <summary>
		/// Like GetCharRect, the rectangle is an untyped object that callers must cast.
		/// </summary>
		public virtual object GetLineRect(int line)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("GetLineRect", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.GetLineRect(line);
		}
		public virtual object GetTextExtent()
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("GetTextExtent", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.GetTextExtent();
		}
		/// <summary>
		/// Indexed by a caret number, with an Int16 width. set_CaretWidth below writes the same
		/// slot.
		/// </summary>
		public virtual System.Int16 get_CaretWidth(System.Int16 caret)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("get_CaretWidth", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_CaretWidth(caret);
		}
		/// <summary>
		/// param0 is the new width. Both the index and the width are limited to the Int16 range.
		/// </summary>
		public virtual void set_CaretWidth(System.Int16 caret, System.Int16 param0)
		{
			if (ocx == null)
				throw new AxHost.InvalidActiveXStateException("set_CaretWidth", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.set_CaretWidth(caret, param0);
		}
	}
}
