/*
 * Builds a form that hosts AxTXTextControl and inserts an RTF with one bold word. It reads the
 * text back in three forms and checks that the words, the bold and the paragraph end survive each
 * one.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Text;
using System.Windows.Forms;
using AxTx4oleLib;
using Xunit;

namespace CSTests
{
	// The text-control wrapper (007, 011) driven as 003's frmTxConverter drives it: an RTF text in,
	// plain text, HTML (through a file) and RTF out. Needs a display (xvfb-run -a).
	public class TxTests
	{
		[Fact]
		public void RtfComesBackAsTextHtmlAndRtf()
		{
			string rtf = @"{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\fs20 Laudo \b normal\b0  do paciente\par}";
			string file = Path.Combine(Path.GetTempPath(), "TxTests_" + Guid.NewGuid().ToString("N") + ".html");
			using (Form form = new Form())
			{
				AxTXTextControl tx = new AxTXTextControl();
				((ISupportInitialize)tx).BeginInit();
				form.Controls.Add(tx);
				((ISupportInitialize)tx).EndInit();
				form.Show();
				tx.CreateControl();

				// Text and selection are cleared first, so the RTF is inserted into an empty
				// control.
				tx.Text = "";
				tx.RTFSelText = "";
				tx.RTFSelText = rtf;
				tx.ImageSaveMode = 1;
				tx.set_LoadSaveAttribute((Tx4oleLib.LoadSaveAttributeConstants)25, 1);
				// The bold markers vanish in this form, so the words read as one run.
				string text = Encoding.GetEncoding(1252).GetString((byte[])tx.SaveToMemory(1, true));
				// The HTML comes only through a file, which is read and deleted before the
				// assertions.
				tx.Save(file, 0, 4);
				string html = File.ReadAllText(file);
				File.Delete(file);
				string back = Encoding.ASCII.GetString((byte[])tx.SaveToMemory(5, true));

				Assert.Contains("Laudo normal do paciente", text);
				Assert.Contains("<b>normal", html);
				Assert.Contains("do paciente</p>", html);
				Assert.StartsWith(@"{\rtf1", back);
				Assert.Contains("do paciente", back);
			}
		}
	}
}
