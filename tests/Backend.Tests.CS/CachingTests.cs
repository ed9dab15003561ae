/*
 * Tests the settings reader Config.AppSettings, the process cache MyCache and the per-user store
 * MySession against the program's settings file. MyCache.SaveSetting overrides or adds a setting
 * in what Config reads, and AppSettings.Reload brings back the file's values. The settings tests
 * therefore begin with Config.Reload, so that overrides left by an earlier test do not change what
 * they read.
 */
using System;
using OBRIVIA;
using OBRIVIA.Caching;
using OBRIVIA.Web;
using Xunit;

namespace Backend.Tests
{
    public class CachingTests : ProgramTest
    {
        [Fact]
        public void SettingsComeFromTheSettingsFile()
        {
            Config.Reload();
            Assert.Equal("Backend", Config.AppSettings["ProjectName"].Value);
            Assert.Equal("Backend", Config.AppSettings["ProjectName"].ToString());
            // Keys are matched without regard to case: "projectname" finds ProjectName.
            Assert.True(Config.AppSettings.Contains("projectname"));
            Assert.Null(Config.AppSettings["NoSuchSetting"]);
            Assert.False(Config.AppSettings.ContainsKey("NoSuchSetting"));
        }

        [Fact]
        public void SaveSettingChangesWhatConfigReadsUntilReload()
        {
            Config.Reload();
            MyCache.SaveSetting("ProjectName", "Changed");
            Assert.Equal("Changed", Config.AppSettings["ProjectName"].Value);
            MyCache.SaveSetting("NewSetting", "added");
            Assert.Equal("added", Config.AppSettings["NewSetting"].Value);
            // Reloading drops every saved override: the changed value goes back to the file's, and
            // the added key is gone.
            Config.AppSettings.Reload();
            Assert.Equal("Backend", Config.AppSettings["ProjectName"].Value);
            Assert.Null(Config.AppSettings["NewSetting"]);
        }

        [Fact]
        public void CacheKeepsRemovesAndExpiresItems()
        {
            Assert.False(MyCache.disable);
            MyCache.AddItem("kept", 42);
            // A lifetime of 0 leaves the item unreadable at once, as the null read below shows.
            MyCache.AddItem("expired", 1, 0);
            MyCache.AddItem("sliding", "s", TimeSpan.FromMinutes(5), true);
            Assert.Equal(42, MyCache.GetItem("kept"));
            Assert.Null(MyCache.GetItem("expired"));
            Assert.Equal("s", MyCache.GetItem("sliding"));
            MyCache.RemoveItem("kept");
            Assert.Null(MyCache.GetItem("kept"));
            MyCache.Clear();
            Assert.Null(MyCache.GetItem("sliding"));
            // Clearing the cache empties the cached items, but settings still read from the file
            // afterwards.
            Assert.Equal("Backend", Config.AppSettings["ProjectName"].Value);
        }

        [Fact]
        public void EachUserHasASessionOfHisOwn()
        {
            Assert.False(MySession.disable);
            MySession.UserSession("ana")["cart"] = 3;
            // Session keys ignore case, so "CART" finds the value stored under "cart".
            Assert.Equal(3, MySession.UserSession("ana")["CART"]);
            Assert.False(MySession.UserSession("bob").ContainsKey("cart"));
            // No session is current in a test, even after sessions of named users have been made.
            Assert.False(MySession.HasSession);
        }
    }
}
