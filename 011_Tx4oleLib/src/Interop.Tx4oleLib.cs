/*
 * Declares COM interop types for an ActiveX text control: enumerations of the integer codes its
 * members accept, a dispatch interface through which managed code calls the control, and an event
 * interface listing the notifications it raises. Callers holding a _DTX4OLE reference pass these
 * enums where its members ask for them. For example, a LoadSaveAttributeConstants value picks
 * which setting get_LoadSaveAttribute reads. Both interfaces are marked ComImport, so their calls
 * go to the COM object and not to managed code. No type here holds state.
 */
namespace Tx4oleLib
{
	public enum AppearanceStyles
	{
		txFlat = 0,
		tx3D = 1,
		txXP = 2,
		txColorScheme = 3
	}

	/// <summary>
	/// The two values are separate bits, so they can be OR-ed: txStartWithNewParagraph |
	/// txStartWithNewSection gives 12. This enum, like every enum here, lacks [Flags], so ToString
	/// on 12 prints "12" rather than both names.
	/// </summary>
	public enum AppendSettingsConstants
	{
	    txStartWithNewParagraph = 4,
	    txStartWithNewSection = 8
	}

	public enum BulletConstants
	{
	    txBulletChar = 0,
	    txBulletFormatChar = 1,
	    txBulletLevel = 2,
	    txBulletPos = 3,
	    txBulletSize = 4,
	    txBulletTextPos = 5,
	    txBulletFont = 6
	}

	/// <summary>
	/// Values run from 0 to 15 without gaps, so casting each integer in that range to the enum
	/// reaches each of the sixteen colors once.
	/// </summary>
	public enum ButtonBarColor
	{
		bbForeColor = 0,
		bbBackColor = 1,
		bbGradientBackColor = 2,
		bbSeparatorColorLight = 3,
		bbSeparatorColorDark = 4,
		bbComboboxBackColor = 5,
		bbButtonBackColorTop = 6,
		bbButtonBackColorMiddle = 7,
		bbButtonBackColorBottom = 8,
		bbButtonHotTrackTop = 9,
		bbButtonHotTrackBottom = 10,
		bbButtonSelectedTop = 11,
		bbButtonSelectedBottom = 12,
		bbButtonPressedTop = 13,
		bbButtonPressedBottom = 14,
		bbButtonFrameColor = 15
	}

	/// <summary>
	/// Each member but txAll is a single bit from 1 to 512. txAll is 1023, the sum of all ten bits,
	/// so it equals every other member OR-ed together. A partial mask such as txSpace | txTab = 3
	/// has no name. This is the type of PermanentControlChars.
	/// </summary>
	public enum ControlCharConstants
	{
	    txSpace = 1,
	    txTab = 2,
	    txParagraph = 4,
	    txLineBreak = 8,
	    txObjectAnchor = 16,
	    txPageBreak = 32,
	    txSectionBreak = 64,
	    txHyphen = 128,
	    txNonBreakingSpace = 256,
	    txTableCellEnd = 512,
	    txAll = 1023
	}

	/// <summary>
	/// Numbering starts at 1, so default(FieldInputPositionConstants), which is 0, matches no
	/// member. The same holds for every enum here whose first value is 1.
	/// </summary>
	public enum FieldInputPositionConstants
	{
	    txInsideField = 1,
	    txOutsideField = 2,
	    txInsideNextField = 3
	}

	public enum FieldTypeConstants
	{
	    txFieldStandard = 0,
	    txFieldExternalLink = 1,
	    txFieldInternalLink = 2,
	    txFieldPageNumber = 3,
	    txFieldLinkTarget = 4,
	    txFieldHighlight = 5,
	    txFieldTopic = 6,
	    txFieldMSWord = 7,
	    txFieldHighEdit = 8,
	    txFieldAllPages = 9
	}

	/// <summary>
	/// Members are single bits, but 32 and 64 are skipped between txMainText (16) and txEvenHeader
	/// (128). A combination such as txHeader | txFooter is 5.
	/// </summary>
	public enum HeaderFooterConstants
	{
	    txHeader = 1,
	    txFirstHeader = 2,
	    txFooter = 4,
	    txFirstFooter = 8,
	    txMainText = 16,
	    txEvenHeader = 128,
	    txEvenFooter = 256
	}

	/// <summary>
	/// Each style is its own bit, so all five together give 31.
	/// </summary>
	public enum HeaderFooterStyleConstants
	{
	    txMouseClick = 1,
	    txNoDblClk = 2,
	    txSolidFrame = 4,
	    txUnframed = 8,
	    txDividingLine = 16
	}

	/// <summary>
	/// txSpacesAndKashida is 3, which is txSpaces | txKashida. The Justification property takes
	/// this type.
	/// </summary>
	public enum JustificationConstants
	{
	    txSpaces = 1,
	    txKashida = 2,
	    txSpacesAndKashida = 3
	}

	/// <summary>
	/// Each list type is a separate bit (1, 2, 4, 8), not a sequential index.
	/// </summary>
	public enum ListTypeConstants
	{
	    txListNone = 1,
	    txListBulleted = 2,
	    txListNumbered = 4,
	    txListStructured = 8
	}

	/// <summary>
	/// The numbers 24 to 27 and 47 to 49 have no member, so Enum.IsDefined returns false for them.
	/// A cast still turns them into this type without error.
	/// </summary>
	public enum LoadSaveAttributeConstants
	{
	    txDocWidth = 0,
	    txDocHeight = 1,
	    txDocLeftMargin = 2,
	    txDocTopMargin = 3,
	    txDocRightMargin = 4,
	    txDocBottomMargin = 5,
	    txDocTitle = 6,
	    txDocBkColor = 7,
	    txCSSFile = 8,
	    txCSSSaveMode = 9,
	    txDocAccessPermissions = 10,
	    txMasterPassword = 11,
	    txUserPassword = 12,
	    txImageCompressionQuality = 13,
	    txImageMaxResolution = 14,
	    txLoadMSWordFields = 15,
	    txLoadHighEditFields = 16,
	    txMSWordFieldTypeNames = 17,
	    txImageSaveMode = 18,
	    txImageExportFormat = 19,
	    txCertificateFileName = 20,
	    txCertificatePassword = 21,
	    txTimeServerURL = 22,
	    txDocumentLevelJavaScriptActions = 23,
	    txAbsPath = 28,
	    txBasePath = 29,
	    txBaseFontSize = 30,
	    txPropFontName = 31,
	    txMonoFontName = 32,
	    txTextColor = 33,
	    txOverwriteTextColor = 34,
	    txTextBkColor = 35,
	    txOverwriteTextBkColor = 36,
	    txLoadImages = 37,
	    txEnableLinks = 38,
	    txEnableHighlights = 39,
	    txEnableTopics = 40,
	    txAuthor = 41,
	    txCreationDate = 42,
	    txDocKeywords = 43,
	    txLastModificationDate = 44,
	    txDocSubject = 45,
	    txCreatorApplication = 46,
	    txLinkColor = 50,
	    txOverwriteLinkColor = 51,
	    txUnderlineLinks = 52
	}

	/// <summary>
	/// Values run contiguously from 0 to 11.
	/// </summary>
	public enum NumberingConstants
	{
	    txNumberingContinue = 0,
	    txNumberingFormat = 1,
	    txNumberingFormatChar = 2,
	    txNumberingLevel = 3,
	    txNumberingPos = 4,
	    txNumberingPostChar = 5,
	    txNumberingPreChar = 6,
	    txNumberingReStart = 7,
	    txNumberingStart = 8,
	    txNumberingTextPos = 9,
	    txNumberingPostText = 10,
	    txNumberingPreText = 11
	}

	public enum ObjectInsertionModeConstants
	{
	    txAsCharacter = 1,
	    txAnchoredToParagraph = 2,
	    txFixedOnPage = 3
	}

	/// <summary>
	/// Values run contiguously from 1 to 17. They select what get_PageBorderAttribute and
	/// set_PageBorderAttribute read or write, and the value travels as object.
	/// </summary>
	public enum PageBorderAttributeConstants
	{
	    txPageBorderLeftBorderWidth = 1,
	    txPageBorderTopBorderWidth = 2,
	    txPageBorderRightBorderWidth = 3,
	    txPageBorderBottomBorderWidth = 4,
	    txPageBorderLeftDistance = 5,
	    txPageBorderTopDistance = 6,
	    txPageBorderRightDistance = 7,
	    txPageBorderBottomDistance = 8,
	    txPageBorderLeftBorderColor = 9,
	    txPageBorderTopBorderColor = 10,
	    txPageBorderRightBorderColor = 11,
	    txPageBorderBottomBorderColor = 12,
	    txPageBorderOmitFirstPage = 13,
	    txPageBorderFirstPageOnly = 14,
	    txPageBorderSurroundHeader = 15,
	    txPageBorderSurroundFooter = 16,
	    txPageBorderMeasureFromText = 17
	}

	public enum PageViewStyles
	{
		txClassicColors = 0,
		txGradientColors = 1
	}

	/// <summary>
	/// pcAll is 7, which is pcBackground | pcHeadersAndFooters | pcMainText. It is passed as the
	/// content argument of get_PageImage.
	/// </summary>
	public enum PictureContentConstants
	{
	    pcBackground = 1,
	    pcHeadersAndFooters = 2,
	    pcMainText = 4,
	    pcAll = 7
	}

	public enum RulerBarColor
	{
		rlForeColor = 0,
		rlBackColor = 1,
		rlGradientBackColor = 2,
		rlSeparatorColorLight = 3,
		rlSeparatorColorDark = 4,
		rlRulerColor = 5
	}

	public enum RulerBarDirection
	{
		txHorizontal = 0,
		txVertical = 1
	}

	/// <summary>
	/// These two values are bits 8 and 9, 256 and 512.
	/// </summary>
	public enum SectionBreakKindConstants
	{
	    txBeginAtNewLine = 256,
	    txBeginAtNewPage = 512
	}

	public enum StatusBarAppearanceStyles
	{
		sbFlat = 0,
		sb3D = 1,
		sbXP = 2,
		sbColorScheme = 3,
		sbVerticalColorScheme = 4
	}

	public enum StatusBarColor
	{
		sbForeColor = 0,
		sbBackColor = 1,
		sbGradientBackColor = 2,
		sbFrameColor = 3,
		sbBackColorTop = 4,
		sbBackColorMiddle = 5,
		sbBackColorBottom = 6,
		sbSeparatorColorLight = 7,
		sbSeparatorColorDark = 8
	}

	/// <summary>
	/// Values run without gaps from 0 to 20.
	/// </summary>
	public enum TableCellAttributeConstants
	{
	    txTableCellHorizontalPos = 0,
	    txTableCellHorizontalExt = 1,
	    txTableCellBorderWidth = 2,
	    txTableCellTextGap = 3,
	    txTableCellBackColor = 4,
	    txTableCellLeftBorderWidth = 5,
	    txTableCellTopBorderWidth = 6,
	    txTableCellRightBorderWidth = 7,
	    txTableCellBottomBorderWidth = 8,
	    txTableCellLeftTextGap = 9,
	    txTableCellTopTextGap = 10,
	    txTableCellRightTextGap = 11,
	    txTableCellBottomTextGap = 12,
	    txTableCellVertAlign = 13,
	    txTableCellHeight = 14,
	    txTableCellPageBreakAllowed = 15,
	    txTableCellIsHeader = 16,
	    txTableCellLeftBorderColor = 17,
	    txTableCellTopBorderColor = 18,
	    txTableCellRightBorderColor = 19,
	    txTableCellBottomBorderColor = 20
	}

	public enum TableInsertConstants
	{
	    txTableInsertInFront = 1,
	    txTableInsertAfter = 2
	}

	/// <summary>
	/// Indexes get_DisplayColor and set_DisplayColor, where each color is carried as a uint.
	/// </summary>
	public enum TextControlColor
	{
		txDesktopColor = 0,
		txLightShadowColor = 1,
		txDarkShadowColor = 2,
		txHeaderFooterLineColor = 3,
		txHeaderFooterLabelColor = 4
	}

	/// <summary>
	/// Used by the TextDirection property and by ChangeTextDirection.
	/// </summary>
	public enum TextDirectionConstants
	{
	    txRightToLeft = 1,
	    txLeftToRight = 2
	}

	/// <summary>
	/// Sequential codes from 1 to 6, passed to ObjectChangeZOrder.
	/// </summary>
	public enum ZOrderConstants
	{
	    txZOrderTopMost = 1,
	    txZOrderTop = 2,
	    txZOrderUp = 3,
	    txZOrderBottomMost = 4,
	    txZOrderBottom = 5,
	    txZOrderDown = 6
	}

	/// <summary>
	/// The control's dispatch interface, with the members that AxTXTextControl forwards and that
	/// the converter form uses. Parameterized properties are get_/set_ method pairs.
	/// The GUIDs in this file are made here: the control's registered ones are not in this
	/// repository.
	/// </summary>
	[System.Runtime.InteropServices.ComImport]
	[System.Runtime.InteropServices.Guid("5688A9A9-2499-4945-8706-F3CA1DB8E234")]
	[System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
	public interface _DTX4OLE
	{
		/// <summary>
		/// The first twenty members carry DispId attributes, so each call is sent to the control by
		/// that fixed dispatch number and not by the member's name. The members from RTFSelText
		/// onward carry no such attribute.
		/// </summary>
		[System.Runtime.InteropServices.DispId(240)] int ObjectPosY { get; set; }
		[System.Runtime.InteropServices.DispId(241)] bool AllowDrag { get; set; }
		[System.Runtime.InteropServices.DispId(242)] bool AllowDrop { get; set; }
		[System.Runtime.InteropServices.DispId(247)] bool EnableSpellChecking { get; set; }
		[System.Runtime.InteropServices.DispId(248)] int MisspelledWords { get; set; }
		[System.Runtime.InteropServices.DispId(252)] int MisspelledWordAtInputPos { get; set; }
		[System.Runtime.InteropServices.DispId(256)] bool TableCanMergeCells { get; set; }
		[System.Runtime.InteropServices.DispId(257)] bool TableCanSplitCells { get; set; }
		[System.Runtime.InteropServices.DispId(259)] short SelectionViewMode { get; set; }
		[System.Runtime.InteropServices.DispId(262)] short ObjectTransparency { get; set; }
		[System.Runtime.InteropServices.DispId(265)] short SectionRestartPageNumbering { get; set; }
		/// <summary>
		/// Typed as ControlCharConstants, so a combined mask, such as 3 for spaces and tabs, is
		/// passed through as a cast of the integer.
		/// </summary>
		[System.Runtime.InteropServices.DispId(266)] ControlCharConstants PermanentControlChars { get; set; }
		[System.Runtime.InteropServices.DispId(271)] bool RightToLeft { get; set; }
		[System.Runtime.InteropServices.DispId(273)] TextDirectionConstants TextDirection { get; set; }
		[System.Runtime.InteropServices.DispId(274)] int Locale { get; set; }
		[System.Runtime.InteropServices.DispId(276)] JustificationConstants Justification { get; set; }
		[System.Runtime.InteropServices.DispId(284)] object ClipboardFormats { get; set; }
		[System.Runtime.InteropServices.DispId(288)] short PageCount { get; set; }
		[System.Runtime.InteropServices.DispId(289)] short ParagraphCount { get; set; }
		[System.Runtime.InteropServices.DispId(290)] string SupportedFonts { get; set; }
		string RTFSelText { get; set; }
		int ImageSaveMode { get; set; }
		/// <summary>
		/// The result is typed object, so the caller must cast it to whatever type the chosen
		/// attribute holds.
		/// </summary>
		object get_LoadSaveAttribute(LoadSaveAttributeConstants attribute);
		void set_LoadSaveAttribute(LoadSaveAttributeConstants attribute, object param0);
		/// <summary>
		/// The three trailing parameters are [Optional] object. C# lets callers omit them and
		/// passes Type.Missing for each one left out.
		/// </summary>
		void Save(string fileName, [System.Runtime.InteropServices.Optional] object offset, [System.Runtime.InteropServices.Optional] object format, [System.Runtime.InteropServices.Optional] object option);
		/// <summary>
		/// Unlike Save and Append, neither argument is marked [Optional], so C# requires a value
		/// for both.
		/// </summary>
		object SaveToMemory(object format, object option);
		bool SectionSelect(int number);
		bool Paste(short format);
		/// <summary>
		/// Takes the same optional offset and format arguments as Save. appendSettings is also
		/// typed object and can be omitted.
		/// </summary>
		int Append(string fileName, [System.Runtime.InteropServices.Optional] object offset, [System.Runtime.InteropServices.Optional] object format, [System.Runtime.InteropServices.Optional] object appendSettings);
		bool AppendFromMemory(object dataBuffer, [System.Runtime.InteropServices.Optional] object format, [System.Runtime.InteropServices.Optional] object appendSettings);
		/// <summary>
		/// The @ prefix is needed because char is a C# keyword; the parameter's name is still char.
		/// </summary>
		object GetCharRect(int @char);
		object GetCaretRect();
		bool ParagraphSelect(int number);
		void InsertSymbolDialog();
		void AboutBox();
		short ObjectGetFromUserId(int objectUserId);
		uint get_DisplayColor(TextControlColor index);
		void set_DisplayColor(TextControlColor index, uint param0);
		bool GrowFont();
		bool ShrinkFont();
		bool IncreaseIndent();
		bool DecreaseIndent();
		int get_MisspelledWordStart(int number);
		int get_MisspelledWordLength(int number);
		bool MisspelledWordDelete(int number, string correctedText);
		object get_PageImage(int number, PictureContentConstants content);
		bool TableMergeCells();
		bool TableSplitCells();
		/// <summary>
		/// Row and column are short here, but int in TableCellSelect and TableSelectCells. int
		/// values passed here must be narrowed with a cast.
		/// </summary>
		string get_TableCellData(short tableId, short row, short column);
		void set_TableCellData(short tableId, short row, short column, string param0);
		object get_PageBorderAttribute(PageBorderAttributeConstants attribute);
		void set_PageBorderAttribute(PageBorderAttributeConstants attribute, object param0);
		bool ObjectChangeZOrder(ZOrderConstants zOrder);
		/// <summary>
		/// tableId is optional, so the method can be called with no arguments.
		/// </summary>
		short TableInsertDialog([System.Runtime.InteropServices.Optional] object tableId);
		bool PageNumberDialog(short fieldId);
		void PrintDialog(string docName);
		bool TableCellSelect(short tableId, int row, int column);
		/// <summary>
		/// row and column are ref parameters, so the control writes values back into the caller's
		/// variables. C# requires both to be definitely assigned before the call.
		/// </summary>
		short TableFromSelection(ref int row, ref int column);
		bool TableDelete(short tableId);
		bool LocaleDialog();
		bool ChangeTextDirection(TextDirectionConstants textDirection);
		bool TableSelectCells(short tableId, int startRow, int startColumn, int endRow, int endColumn);
		int get_PageStart(int number);
		int get_PageLength(int number);
		bool PageSelect(int number);
		int get_SectionStart(int number);
		int get_SectionLength(int number);
		object GetLineRect(int line);
		object GetTextExtent();
		/// <summary>
		/// A parameterized property written as a method pair. The caret argument selects which
		/// width get_CaretWidth reads and set_CaretWidth writes.
		/// </summary>
		short get_CaretWidth(short caret);
		void set_CaretWidth(short caret, short param0);
	}

	/// <summary>
	/// The control's event (source) interface, one method per event of AxTXTextControl. The
	/// events' parameters are not known here and no caller reads them, so the methods take none.
	/// </summary>
	[System.Runtime.InteropServices.ComImport]
	[System.Runtime.InteropServices.Guid("3FDE1023-28FE-4DA7-AFAD-64DD5C750DBA")]
	[System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
	public interface _DTX4OLEEvents
	{
		/// <summary>
		/// None of these members has a DispId attribute, so unlike the first twenty members of
		/// _DTX4OLE, nothing here fixes the dispatch number each event uses.
		/// </summary>
		void XMLInvalid();
		void Change();
		void DblClick();
		void HScroll();
		void VScroll();
		void PosChange();
		void Move();
		void Size();
		void KeyDown();
		void KeyPress();
		void KeyUp();
		void MouseDown();
		void MouseMove();
		void MouseUp();
		void FieldChanged();
		void FieldClicked();
		void FieldCreated();
		void FieldDblClicked();
		void FieldDeleted();
		void FieldSetCursor();
		void ObjectClicked();
		void ObjectMoved();
		void ObjectSized();
		void Click();
		void ObjectDblClicked();
		void Error();
		void ObjectDeleted();
		void ObjectCreated();
		void ConnectTools();
		void ObjectSetZoom();
		void ObjectGetZoom();
		void ObjectPrint();
		void ObjectGetData();
		void ObjectRightClicked();
		void TextFrameActivated();
		void TextFrameDeactivated();
		void PageChanged();
		void SectionChanged();
		void SpellCheckText();
		void ContextMenuOpening();
		void ObjectSetData();
		void ObjectGethWnd();
		void ObjectScrollOut();
		void AutoLink();
		void FieldEntered();
		void FieldLeft();
		void HExpand();
		void VExpand();
		void Zoomed();
		void CharFormatChange();
		void PageFormatChange();
		void ParagraphChange();
		void ParagraphFormatChange();
		void CaretOut();
		void CaretOutLeft();
		void CaretOutTop();
		void CaretOutRight();
		void CaretOutBottom();
		void AutoScroll();
		void KeyStateChange();
		void ViewClicked();
		void ViewWordDblClicked();
		void TableCreated();
		void TableDeleted();
		void HeaderFooterActivated();
		void HeaderFooterDeactivated();
		void FieldLinkClicked();
		void StyleListChanged();
		void StyleChanged();
		void TableFormatChanged();
		void XMLNotWellFormed();
	}
}
