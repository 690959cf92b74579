// Stands in for onlyconnect's HTML editing interfaces (the document, style sheet, element and
// text range of a browser's DOM) as Common/Mail calls them. Plain .NET interfaces: the browser
// Mono runs has no MSHTML document to cast to them.
namespace onlyconnect
{
    public interface IHTMLDocument2
    {
        /// <summary>The address of the document ("about:blank" for a new one).</summary>
        string GetURL();
        IHTMLStyleSheet CreateStyleSheet(string url, int index);
        IHTMLSelectionObject getSelection();
    }

    public interface IHTMLStyleSheet
    {
        int AddRule(string selector, string style, int index);
    }

    public interface IHTMLElement3
    {
        string contentEditable { get; set; }
    }

    public interface IHTMLSelectionObject
    {
        object createRange();
    }

    public interface IHTMLTxtRange
    {
        void pasteHTML(string html);
    }
}
