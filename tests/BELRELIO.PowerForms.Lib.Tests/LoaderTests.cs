/*
 * Checks that ListInfoLoader, asked for the lists of a served farm seeded with one list, reports
 * that list by title through its completion event, with no error.
 */
using System;
using System.Linq;
using System.Threading;
using BELRELIO.PowerForms.Lib;
using BELRELIO.PowerWebForms.Tests;
using Xunit;

namespace BELRELIO.PowerForms.Lib.Tests
{
    /// <summary>A loader's SOAP client against the served server.</summary>
    public class LoaderTests
    {
        [Fact]
        public void ListInfoLoaderReadsTheListsOfTheServedSite()
        {
            using (var farm = new ServedFarm("<List Id='{11111111-2222-3333-4444-555555555555}' Title='Customers' Url='Lists/Customers' />"))
            {
                LibrarySettings.ServerUrl = farm.Url.TrimEnd('/');
                var done = new ManualResetEventSlim();
                ListCollectionLoadEventArgs answer = null;
                var loader = new ListInfoLoader();
                loader.ListCollectionLoadingCompleted += (s, e) => { answer = e; done.Set(); };
                loader.LoadLists(farm.Url);
                // The event arrives asynchronously and the handler stores the arguments before
                // setting the signal; Wait fails the test after 60 seconds instead of hanging, and
                // answer is read only after that.
                Assert.True(done.Wait(TimeSpan.FromSeconds(60)));
                Assert.Null(answer.Error);
                Assert.Contains(answer.Lists, l => l.Title == "Customers");
            }
        }
    }
}
