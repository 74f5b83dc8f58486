// Stand-in for mshtml, the interop library of Internet Explorer's HTML engine, which does not exist
// here: only the event object that a page's event handlers get, with the two members they set.
namespace mshtml
{
    public interface IHTMLEventObj
    {
        /// <summary>True keeps the event from going on to the element's parents.</summary>
        bool cancelBubble { get; set; }

        /// <summary>False cancels the event's default action.</summary>
        object returnValue { get; set; }
    }
}
