using System;
using System.Linq;
using StoreClasses;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>The store database layer on ESC_V20 made by the shipped scripts, as the back office calls it.</summary>
    [Collection("Database")]
    public class StoreClassesTests
    {
        public StoreClassesTests()
        {
            EntityUtility.Server = DatabasesFixture.Server;
        }

        [Fact]
        public void ItemSavesAndLoadsAgain()
        {
            var item = new ItemWrapper() { ItemID = "T-ITEM1", ItemName = "Test item", NewPrice = 9.99M };
            Assert.True(item.SaveOrUpdate());
            var back = new ItemWrapper("t-item1");
            Assert.Equal("Test item", back.ItemName);
            Assert.Equal(9.99M, back.NewPrice);
        }
    }
}
