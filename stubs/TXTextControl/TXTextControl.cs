// Stands in for the text-control ActiveX (its dispatch interface Tx4oleLib._DTX4OLE) that 007's
// AxTXTextControl hosts and 003's frmTxConverter uses to convert RTF texts. The engine is a
// commercial product that is not rebuilt here: this plain stand-in keeps the text in a WinForms
// RichTextBox and gives it back as text, HTML, RTF or XML. There is no COM: the wrapper makes this
// class through Microsoft.VisualBasic's CreateObject, which finds it by its ProgId among the
// assemblies beside the program. Members that nothing calls throw NotSupportedException.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Tx4oleLib;

namespace TXTextControlStandIn
{
	[ProgId("Tx4oleLib.TXTextControl")]
	public class TXTextControl : _DTX4OLE
	{
		// Format numbers as frmTxConverter.EnumTipoTexto gives them.
		private const int AnsiText = 1, Html = 4, Rtf = 5, UnicodeText = 7, Xml = 10;

		private static readonly Encoding Ansi = Encoding.GetEncoding(1252);

		private readonly RichTextBox box = new RichTextBox();
		private readonly Dictionary<LoadSaveAttributeConstants, object> attributes = new Dictionary<LoadSaveAttributeConstants, object>();

		public string RTFSelText
		{
			get { return box.SelectedRtf; }
			set
			{
				// Mono's RichTextBox takes only RTF in SelectedRtf (empty or plain text throws there);
				// other text goes in as it is.
				if (value.StartsWith(@"{\rtf"))
					box.SelectedRtf = value;
				else
					box.SelectedText = value;
			}
		}

		/// <summary>
		/// Only stored and read back: Convert never uses it, unlike the control, where it sets how
		/// images are written when a document is saved.
		/// </summary>
		public int ImageSaveMode { get; set; }

		/// <summary>
		/// Load/save attributes are only kept in the dictionary and handed back, null for one never
		/// set. Save and SaveToMemory never read them, unlike the control, which applies them when
		/// it loads or saves.
		/// </summary>
		public object get_LoadSaveAttribute(LoadSaveAttributeConstants attribute)
		{
			object value;
			attributes.TryGetValue(attribute, out value);
			return value;
		}

		public void set_LoadSaveAttribute(LoadSaveAttributeConstants attribute, object param0)
		{
			attributes[attribute] = param0;
		}

		public void Save(string fileName, object offset, object format, object option)
		{
			File.WriteAllBytes(fileName, Convert(format));
		}

		public object SaveToMemory(object format, object option)
		{
			return Convert(format);
		}

		private byte[] Convert(object format)
		{
			switch (System.Convert.ToInt32(format))
			{
				case AnsiText:
					return Ansi.GetBytes(box.Text.Replace("\n", "\r\n"));
				case UnicodeText:
					return Encoding.Unicode.GetBytes(box.Text.Replace("\n", "\r\n"));
				case Rtf:
					return Ansi.GetBytes(box.Rtf);
				case Html:
					return Encoding.UTF8.GetBytes(ToHtml());
				case Xml:
					return ToXml();
				default:
					throw new NotSupportedException("format " + format + " is not made by the stand-in");
			}
		}

		private string[] Paragraphs()
		{
			return box.Text.TrimEnd('\n').Split('\n');
		}

		// One <p> per paragraph, with <b>, <i> and <u> where the characters' font has them.
		private string ToHtml()
		{
			// Only paragraph breaks and bold, italic and underline reach this HTML. The control's
			// own HTML export also carries fonts, sizes and colours, which are lost here.
			StringBuilder html = new StringBuilder("<html>\r\n<head><meta http-equiv=\"Content-Type\" content=\"text/html; charset=utf-8\"></head>\r\n<body>\r\n");
			int selectionStart = box.SelectionStart, selectionLength = box.SelectionLength;
			int position = 0;
			foreach (string paragraph in Paragraphs())
			{
				html.Append("<p>");
				string open = "", close = "";
				for (int i = 0; i < paragraph.Length; i++)
				{
					box.Select(position + i, 1);
					System.Drawing.Font font = box.SelectionFont;
					string tags = (font != null && font.Bold ? "b" : "") + (font != null && font.Italic ? "i" : "") + (font != null && font.Underline ? "u" : "");
					if (i == 0 || tags != open)
					{
						html.Append(close);
						open = tags;
						close = "";
						foreach (char tag in tags)
						{
							html.Append("<" + tag + ">");
							close = "</" + tag + ">" + close;
						}
					}
					html.Append(System.Net.WebUtility.HtmlEncode(paragraph[i].ToString()));
				}
				html.Append(close).Append("</p>\r\n");
				position += paragraph.Length + 1;
			}
			box.Select(selectionStart, selectionLength);
			return html.Append("</body>\r\n</html>\r\n").ToString();
		}

		private byte[] ToXml()
		{
			using (MemoryStream stream = new MemoryStream())
			{
				using (XmlWriter writer = XmlWriter.Create(stream, new XmlWriterSettings { Encoding = new UTF8Encoding(false), Indent = true }))
				{
					writer.WriteStartElement("document");
					foreach (string paragraph in Paragraphs())
						writer.WriteElementString("p", paragraph);
					writer.WriteEndElement();
				}
				return stream.ToArray();
			}
		}

		private static Exception Unsupported()
		{
			return new NotSupportedException("not made by the stand-in: nothing in the suite calls it");
		}

		int _DTX4OLE.ObjectPosY { get { throw Unsupported(); } set { throw Unsupported(); } }
		bool _DTX4OLE.AllowDrag { get { throw Unsupported(); } set { throw Unsupported(); } }
		bool _DTX4OLE.AllowDrop { get { throw Unsupported(); } set { throw Unsupported(); } }
		bool _DTX4OLE.EnableSpellChecking { get { throw Unsupported(); } set { throw Unsupported(); } }
		int _DTX4OLE.MisspelledWords { get { throw Unsupported(); } set { throw Unsupported(); } }
		int _DTX4OLE.MisspelledWordAtInputPos { get { throw Unsupported(); } set { throw Unsupported(); } }
		bool _DTX4OLE.TableCanMergeCells { get { throw Unsupported(); } set { throw Unsupported(); } }
		bool _DTX4OLE.TableCanSplitCells { get { throw Unsupported(); } set { throw Unsupported(); } }
		short _DTX4OLE.SelectionViewMode { get { throw Unsupported(); } set { throw Unsupported(); } }
		short _DTX4OLE.ObjectTransparency { get { throw Unsupported(); } set { throw Unsupported(); } }
		short _DTX4OLE.SectionRestartPageNumbering { get { throw Unsupported(); } set { throw Unsupported(); } }
		ControlCharConstants _DTX4OLE.PermanentControlChars { get { throw Unsupported(); } set { throw Unsupported(); } }
		bool _DTX4OLE.RightToLeft { get { throw Unsupported(); } set { throw Unsupported(); } }
		TextDirectionConstants _DTX4OLE.TextDirection { get { throw Unsupported(); } set { throw Unsupported(); } }
		int _DTX4OLE.Locale { get { throw Unsupported(); } set { throw Unsupported(); } }
		JustificationConstants _DTX4OLE.Justification { get { throw Unsupported(); } set { throw Unsupported(); } }
		object _DTX4OLE.ClipboardFormats { get { throw Unsupported(); } set { throw Unsupported(); } }
		short _DTX4OLE.PageCount { get { throw Unsupported(); } set { throw Unsupported(); } }
		short _DTX4OLE.ParagraphCount { get { throw Unsupported(); } set { throw Unsupported(); } }
		string _DTX4OLE.SupportedFonts { get { throw Unsupported(); } set { throw Unsupported(); } }
		bool _DTX4OLE.SectionSelect(int number) { throw Unsupported(); }
		bool _DTX4OLE.Paste(short format) { throw Unsupported(); }
		int _DTX4OLE.Append(string fileName, object offset, object format, object appendSettings) { throw Unsupported(); }
		bool _DTX4OLE.AppendFromMemory(object dataBuffer, object format, object appendSettings) { throw Unsupported(); }
		object _DTX4OLE.GetCharRect(int @char) { throw Unsupported(); }
		object _DTX4OLE.GetCaretRect() { throw Unsupported(); }
		bool _DTX4OLE.ParagraphSelect(int number) { throw Unsupported(); }
		void _DTX4OLE.InsertSymbolDialog() { throw Unsupported(); }
		void _DTX4OLE.AboutBox() { throw Unsupported(); }
		short _DTX4OLE.ObjectGetFromUserId(int objectUserId) { throw Unsupported(); }
		uint _DTX4OLE.get_DisplayColor(TextControlColor index) { throw Unsupported(); }
		void _DTX4OLE.set_DisplayColor(TextControlColor index, uint param0) { throw Unsupported(); }
		bool _DTX4OLE.GrowFont() { throw Unsupported(); }
		bool _DTX4OLE.ShrinkFont() { throw Unsupported(); }
		bool _DTX4OLE.IncreaseIndent() { throw Unsupported(); }
		bool _DTX4OLE.DecreaseIndent() { throw Unsupported(); }
		int _DTX4OLE.get_MisspelledWordStart(int number) { throw Unsupported(); }
		int _DTX4OLE.get_MisspelledWordLength(int number) { throw Unsupported(); }
		bool _DTX4OLE.MisspelledWordDelete(int number, string correctedText) { throw Unsupported(); }
		object _DTX4OLE.get_PageImage(int number, PictureContentConstants content) { throw Unsupported(); }
		bool _DTX4OLE.TableMergeCells() { throw Unsupported(); }
		bool _DTX4OLE.TableSplitCells() { throw Unsupported(); }
		string _DTX4OLE.get_TableCellData(short tableId, short row, short column) { throw Unsupported(); }
		void _DTX4OLE.set_TableCellData(short tableId, short row, short column, string param0) { throw Unsupported(); }
		object _DTX4OLE.get_PageBorderAttribute(PageBorderAttributeConstants attribute) { throw Unsupported(); }
		void _DTX4OLE.set_PageBorderAttribute(PageBorderAttributeConstants attribute, object param0) { throw Unsupported(); }
		bool _DTX4OLE.ObjectChangeZOrder(ZOrderConstants zOrder) { throw Unsupported(); }
		short _DTX4OLE.TableInsertDialog(object tableId) { throw Unsupported(); }
		bool _DTX4OLE.PageNumberDialog(short fieldId) { throw Unsupported(); }
		void _DTX4OLE.PrintDialog(string docName) { throw Unsupported(); }
		bool _DTX4OLE.TableCellSelect(short tableId, int row, int column) { throw Unsupported(); }
		short _DTX4OLE.TableFromSelection(ref int row, ref int column) { throw Unsupported(); }
		bool _DTX4OLE.TableDelete(short tableId) { throw Unsupported(); }
		bool _DTX4OLE.LocaleDialog() { throw Unsupported(); }
		bool _DTX4OLE.ChangeTextDirection(TextDirectionConstants textDirection) { throw Unsupported(); }
		bool _DTX4OLE.TableSelectCells(short tableId, int startRow, int startColumn, int endRow, int endColumn) { throw Unsupported(); }
		int _DTX4OLE.get_PageStart(int number) { throw Unsupported(); }
		int _DTX4OLE.get_PageLength(int number) { throw Unsupported(); }
		bool _DTX4OLE.PageSelect(int number) { throw Unsupported(); }
		int _DTX4OLE.get_SectionStart(int number) { throw Unsupported(); }
		int _DTX4OLE.get_SectionLength(int number) { throw Unsupported(); }
		object _DTX4OLE.GetLineRect(int line) { throw Unsupported(); }
		object _DTX4OLE.GetTextExtent() { throw Unsupported(); }
		short _DTX4OLE.get_CaretWidth(short caret) { throw Unsupported(); }
		void _DTX4OLE.set_CaretWidth(short caret, short param0) { throw Unsupported(); }
	}
}
