/*
 * Tests the component's password-request event using a temporary zip document written by the
 * constructor, whose three entries each hold the same text. Each test attaches handlers through
 * the event interface, opens that document, and checks the request counts the handlers recorded
 * and whether OpenFile returned a result. xUnit builds a new instance for each test, so the
 * component, the list and the file are fresh every time.
 */
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Text;
using AxFILESYSTEMLib;
using FILESYSTEMLib;
using Xunit;

/// <summary>
/// The library's event provider and sink helper, subscribed through _DPageManagerEvents_Event on
/// the page-manager component that raises RequestPassword while it opens a protected document.
/// </summary>
public class EventProviderTests
{
    private readonly PageManagerComponent component = new PageManagerComponent();
    private readonly List<int> requests = new List<int>();
    /// <summary>
    /// GetTempFileName creates an empty file and returns its path; the constructor then overwrites
    /// that file through File.Create.
    /// </summary>
    private readonly string document = Path.GetTempFileName();

    public EventProviderTests()
    {
        using (var archive = new ZipArchive(File.Create(this.document), ZipArchiveMode.Create))
        {
            foreach (var entry in new[] { "Tag", "Password", "1/OCR" })
            {
                using (var stream = archive.CreateEntry(entry).Open())
                {
                    // Six is the UTF-8 byte count of the six-letter text, so changing the text
                    // needs a matching count.
                    stream.Write(Encoding.UTF8.GetBytes("secret"), 0, 6);
                }
            }
        }
    }

    /// <summary>
    /// Typed as the event interface, so += and -= below go through its add and remove accessors.
    /// </summary>
    private _DPageManagerEvents_Event Events => this.component;

    private void Cancel(int requestCount, ref string password, ref bool cancel)
    {
        this.requests.Add(requestCount);
        cancel = true;
    }

    private void Answer(int requestCount, ref string password, ref bool cancel)
    {
        this.requests.Add(requestCount);
        // The first request gets a wrong value, so the expected counts 1 then 2 mean the component
        // is expected to ask again before OpenFile returns.
        password = requestCount == 1 ? "wrong" : "secret";
    }

    [Fact]
    public void HandlerGetsTheEventAndItsPasswordFlowsBack()
    {
        this.Events.RequestPassword += this.Answer;

        Assert.NotNull(this.component.OpenFile(this.document, false, ""));
        Assert.Equal(new[] { 1, 2 }, this.requests);
    }

    [Fact]
    public void CancelFlowsBackAndStopsTheOpen()
    {
        this.Events.RequestPassword += this.Cancel;

        Assert.Null(this.component.OpenFile(this.document, false, ""));
        Assert.Equal(new[] { 1 }, this.requests);
    }

    [Fact]
    public void HandlerAddedTwiceRunsTwiceAndRemoveTakesOne()
    {
        this.Events.RequestPassword += this.Cancel;
        // The same handler added twice is expected to record two calls for one open; after one
        // removal, a single call remains.
        this.Events.RequestPassword += this.Cancel;
        this.component.OpenFile(this.document, false, "");
        Assert.Equal(2, this.requests.Count);

        this.requests.Clear();
        this.Events.RequestPassword -= this.Cancel;
        this.component.OpenFile(this.document, false, "");
        Assert.Single(this.requests);
    }

    [Fact]
    public void RemovingAnUnknownHandlerChangesNothing()
    {
        this.Events.RequestPassword += this.Cancel;
        // Answer was never added, so this removal matches nothing and Cancel stays subscribed.
        this.Events.RequestPassword -= this.Answer;

        this.component.OpenFile(this.document, false, "");
        Assert.Single(this.requests);
    }
}
