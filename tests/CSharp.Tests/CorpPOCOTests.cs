/*
 * Checks the fixup behaviour of the POCO entities without a database. Setting a navigation fills
 * the foreign key and the other side's collection, and changing the key drops that link. A parent
 * key change is copied to its children, and the fixup collection ignores a repeated add and
 * detaches each item on Clear. The last test maps each client state to an Entity Framework
 * EntityState, and an undefined value falls back to Unchanged.
 */
using System.Data.Entity;
using CorpPOCO;
using POCO;
using Xunit;

namespace CSharp.Tests
{
    public class CorpPOCOTests
    {
        [Fact]
        public void ForeignKeyChangeLinksAndUnlinksTheNavigation()
        {
            var category = new Category { CategoryID = "C1" };
            var item = new Item { ItemID = "I1" };
            item.Category = category;
            Assert.Equal("C1", item.CategoryID);
            Assert.Contains(item, category.Items);

            // No category object with key C2 is attached, so the item drops its Category and
            // leaves C1's Items.
            item.CategoryID = "C2";
            Assert.Null(item.Category);
            Assert.DoesNotContain(item, category.Items);
        }

        [Fact]
        public void ParentKeyChangeReachesItsChildren()
        {
            var customer = new Customer { CustomerID = "100" };
            var transaction = new CustomerTransaction { TransactionID = 1 };
            customer.CustomerTransactions.Add(transaction);
            Assert.Same(customer, transaction.Customer);

            customer.CustomerID = "200";
            Assert.Equal("200", transaction.CustomerID);
            Assert.Same(customer, transaction.Customer);
        }

        [Fact]
        public void FixupCollectionIgnoresDuplicatesAndClearDetachesEachChild()
        {
            var category = new Category { CategoryID = "C1" };
            var item = new Item();
            category.Items.Add(item);
            // Adding the same item a second time leaves a single entry.
            category.Items.Add(item);
            Assert.Single(category.Items);

            // Clear detaches each child, setting its Category back to null.
            category.Items.Clear();
            Assert.Null(item.Category);
        }

        [Theory]
        [InlineData(state.Added, EntityState.Added)]
        [InlineData(state.Modified, EntityState.Modified)]
        [InlineData(state.Deleted, EntityState.Deleted)]
        [InlineData(state.Unchanged, EntityState.Unchanged)]
        [InlineData((state)42, EntityState.Unchanged)]
        public void StateHolperMapsTheClientStateToTheEntityState(state given, EntityState expected)
        {
            Assert.Equal(expected, StateHolper.GetEntityState(given));
        }
    }
}
