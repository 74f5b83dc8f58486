using System.Text;
using System.Windows.Forms;
using Xunit;

namespace AdminTool.Tests
{
    public class DialogTests
    {
        private static Control Find(Form form, string name)
        {
            return form.Controls.Find(name, true)[0];
        }

        [Fact]
        public void AboutFormShowsItsHiddenTextsAndVersionWithEqualMargins()
        {
            using (AboutForm form = new AboutForm())
            {
                Control ver = Find(form, "labelVer");
                Control copyright = Find(form, "labelCopyright");
                Control ok = Find(form, "buttonOK");

                Assert.Equal("117793775", form.Text);
                Assert.StartsWith("117793783", ver.Text);
                Assert.Equal("117793758", copyright.Text);
                Control wider = copyright.Right > ver.Right ? copyright : ver;
                Assert.Equal(wider.Right + wider.Left, form.Width);
                Assert.Equal((form.Width - ok.Width) / 2, ok.Left);
            }
        }

        [Fact]
        public void InputFormClosesWithOkOnEnterAndCancelOnEscape()
        {
            using (InputForm form = new InputForm())
            {
                Assert.Equal("117793568", form.Text);
                form.Shown += delegate { form.AcceptButton.PerformClick(); };
                Assert.Equal(DialogResult.OK, form.ShowDialog());
            }
            using (InputForm form = new InputForm())
            {
                form.Shown += delegate { form.CancelButton.PerformClick(); };
                Assert.Equal(DialogResult.Cancel, form.ShowDialog());
            }
        }

        [Fact]
        public void TextViewFormHoldsAReadOnlyTextBox()
        {
            using (TextViewForm form = new TextViewForm())
            {
                Assert.Equal("117795442", form.Text);
                Assert.True(((RichTextBox)Find(form, "textBox")).ReadOnly);
            }
        }
    }

    public class XorCipherTests
    {
        private static readonly byte[] Key = { 7, 1, 9 };

        [Fact]
        public void EncodesInPlaceChainingOnTheInputBytes()
        {
            byte[] data = Encoding.ASCII.GetBytes("hello");
            Assert.Same(data, XorCipher.Apply(Key, data));
            Assert.Equal(new byte[] { 0x66, 0x2f, 0x01, 0x23, 0x1a }, data);

            // Only the last byte differs, so only the last output byte changes.
            Assert.Equal(new byte[] { 0x66, 0x2f, 0x01, 0x23, 0x05 }, XorCipher.Apply(Key, Encoding.ASCII.GetBytes("hellp")));
        }

        [Fact]
        public void EmptyDataComesBackUnchanged()
        {
            Assert.Empty(XorCipher.Apply(Key, new byte[0]));
        }
    }
}
