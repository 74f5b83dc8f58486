/*
 * Holds file bytes with an optional file name and content type. The shorter constructors chain to
 * the three-argument one and pass null for each value left out; nothing checks the array for null.
 */
namespace pridelio.mobile
{
	public class FileParameter
	{
		byte[] file;
		string filename;
		string contenttype;
		
		public FileParameter(byte[] file) : this(file, null)
		{ }
		public FileParameter(byte[] file, string filename) : this(file, filename, null)
		{ }
		public FileParameter(byte[] file, string filename, string contenttype)
		{
			this.file = file;
			this.filename = filename;
			this.contenttype = contenttype;
		}
		
		public byte[] File
		{
			get { return this.file; }
			set { this.file = value; }
		}
		public string FileName
		{
			get { return this.filename; }
			set { this.filename = value; }
		}
		public string ContentType
		{
			get { return this.contenttype; }
			set { this.contenttype = value; }
		}
	}
}
