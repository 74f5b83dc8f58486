using System;
using DShowNET;
using System.Runtime.InteropServices;

namespace AsfStream
{
	///<summary>
	///  Provides information about an audio input pin on an audio capture graph.
	///</summary>
	public class AudioInputConnector
	{
		///<summary>Gets / sets the Pin object.</summary>
		internal IPin Pin;

		///<summary>Gets / sets the name of the pin.</summary>
		internal string name;


		private AudioInputConnector()
		{
				
		}

		internal AudioInputConnector(IPin pin)
		{
			PinInfo pinInfo = new PinInfo();
			Pin = pin;
			pin.QueryPinInfo(ref pinInfo);
			name = pinInfo.name;
			// QueryPinInfo hands back a counted reference to the owning filter; releasing it here
			// keeps this object from holding the filter alive, since only the pin is kept.
			if (pinInfo.filter != null)
				DsCom.ReleaseComObject( pinInfo.filter );
			pinInfo.filter = null;
		}

		~AudioInputConnector()
		{
			Dispose();
		}

		///<summary>Suppresses finalization of the <see cref="AsfStream.AudioInputConnector">AudioInputConnector</see>.</summary>
		public void Dispose()
		{
			GC.SuppressFinalize(this);
		}

		///<summary>Gets the name associated with the pin connection.</summary>
		public string Name
		{
			get
			{
				return name;
			}
		}

		///<summary>Determines whether the specified <see cref="T:System.Object">Object</see> is equal to the current <see cref="T:System.Object">Object</see>.</summary>
		public override bool Equals(object obj)
		{
			AudioInputConnector inputConnector = obj as AudioInputConnector;
			if (inputConnector == null)
				return false;

			if (name != inputConnector.Name) return false;
            // Compares references, not COM identity, so two wrappers around the same pin match
            // only when they hold the same runtime wrapper.
            if ((object)Pin != (object)inputConnector.Pin) return false;
			

			return true;
		}

		///<summary>Serves as a hash function for a particular type.</summary>
		public override int GetHashCode()
		{
			// Uses the base hash, so objects that compare equal may hash differently in
			// dictionaries or sets.
			return base.GetHashCode();
		}
	}
}
