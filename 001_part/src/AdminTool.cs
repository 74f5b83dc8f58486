/*
 * Three dialog forms set their captions and labels from j.et calls when constructed, and each
 * disposes its designer container when closed. XorCipher.Apply scrambles a byte array with a
 * keystream derived from the key and the data length. It reads key[0], key[1] and key[2], so the
 * key needs at least three bytes. It overwrites the caller's array and returns that same array.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

#pragma warning disable 1591

public sealed partial class AboutForm : Form
{
 private IContainer components;
 private Button buttonOK;
 private Label labelVer;
 private Label labelCopyright;

 public AboutForm()
 {
  InitializeComponent();

  this.Text = j.et( 117793775 );
  this.labelVer.Text = j.et( 117793783 ) + FileVersionInfo.GetVersionInfo( Assembly.GetExecutingAssembly().Location ).FileVersion;
  this.labelCopyright.Text = j.et( 117793758 );

  // Each label's right edge plus its left margin gives equal margins on both sides; for example,
  // Right 250 and Left 12 give a width of 262.
  this.Width = ( labelCopyright.Right > labelVer.Right ) ? labelCopyright.Right + labelCopyright.Left :
                                                           labelVer.Right + labelVer.Left;
  // Centers the button horizontally and keeps its designer Y position.
  this.buttonOK.Location = new Point( ( this.Width - this.buttonOK.Width ) / 2, this.buttonOK.Location.Y );
 }

 protected override void Dispose(bool disposing)
 {
  // components stays null when the designer created no components, so the null check is needed.
  if( disposing && ( components != null ) )
  {
   components.Dispose();
  }
  base.Dispose( disposing );
 }
}



public sealed partial class InputForm : Form
{
 private String m_sPass;
 private IContainer components;
 private TextBox textPass;
 private Label labelPass;
 private Button buttonOK;
 private Button buttonCancel;

 public InputForm()
 {
  InitializeComponent();
  this.Text = j.et( 117793568 );
 }

 protected override void Dispose(bool disposing)
 {
  if( disposing && (components != null) )
  {
   components.Dispose();
  }
  base.Dispose( disposing );
 }
}



public sealed partial class TextViewForm : Form
{
 private IContainer components;
 private RichTextBox textBox;

 public TextViewForm()
 {
  InitializeComponent();
  this.Text = j.et( 117795442 );
 }

 protected override void Dispose(bool disposing)
 {
  if( disposing && (components != null) )
  {
   components.Dispose();
  }
  base.Dispose( disposing );
 }

 private delegate void LineHandler( String splash );
}




static class XorCipher // trivial encryption.  Not secure at all.
{
 public static byte [] Apply( byte [] key, byte [] data )
 {
  byte keyByte = key[1];
  int len = data.Length;
  // + binds tighter than ^, so this is (len + 11) ^ (keyByte + 7); len 5, keyByte 1 gives
  // 16 ^ 8 = 24.
  byte last = (byte) ( len + 11 ^ keyByte + 7 );
  // The seed mixes key[0], key[2] and the length-derived value, so the same key with a different
  // data length gives a different keystream.
  uint state = ( key[0] | (uint) key[2] << 8 ) + ( (uint) last << 3 );
  ushort keyBits = 0;

  for( int i = 0; i < len; i++ )
  {
   // One linear congruential step serves two bytes: bits 16 to 23 of the state feed even indexes
   // and bits 24 to 31 feed odd ones.
   if( ( i & 1 ) == 0 )
   {
    state = state * 214013 + 2531011;
    keyBits = (ushort)( state >> 16 );
   }

   byte x = (byte) keyBits;
   keyBits >>= 8;

   byte input = data[i];

   data[i] = (byte) (
                     input
                     ^ keyByte
                     ^ (byte) ( last + 3 )
                     ^ x
                    );

   // The chain uses the byte before it was overwritten, so output i depends on the plain input at
   // i-1.
   last = input;
  }

  return data;   // encoded in-situ
 }
}
