/*
 * Error code and message plus the list of classes for a profile.
 */
using System.Collections.Generic;

namespace pridelio.mobile
{
	public class JSONProfileClassesResponse
	{
		public int errorCode;
		public string errorMessage;
		public List<JSONClass> data;
	}
}
