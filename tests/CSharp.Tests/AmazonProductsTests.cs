using System;
using System.IO;
using AmazonMWS;
using Xunit;

namespace CSharp.Tests
{
    /// <summary>
    /// AmazonMWS.AmazonProducts against the Amazon MWS stand-in (started by the test command; its
    /// data folder is AMAZON_MWS_DATA), called as QuickImporter.GetFromAmazonMWS calls it.
    /// </summary>
    public class AmazonProductsTests
    {
        public AmazonProductsTests()
        {
            string data = Environment.GetEnvironmentVariable("AMAZON_MWS_DATA");
            File.WriteAllLines(Path.Combine(data, "sellers.tsv"), new[] {
                "SellerId\tAWSAccessKeyId\tSecretKey\tMarketplaceId",
                "A2SELLER\tAKIAKEY1\tsecret+/key=1\tATVPDKIKX0DER" });
            File.WriteAllLines(Path.Combine(data, "products.tsv"), new[] {
                "ASIN\tUPC\tListPrice\tTitle\tArtist\tBinding\tManufacturer",
                "B00TESTCD1\t724384960650\t18.98\tKind of Blue\tMiles Davis\tAudio CD\tColumbia" });
            File.WriteAllLines(Path.Combine(data, "offers.tsv"), new[] {
                "ASIN\tCondition\tLandedPrice",
                "B00TESTCD1\tNew\t12.50", "B00TESTCD1\tNew\t11.75", "B00TESTCD1\tUsed\t6.20" });
        }

        [Fact]
        public void FindsTheAsinByUpcAndReadsTheItemWithItsLowestOffers()
        {
            var aws = new AmazonProducts("AKIAKEY1", "secret+/key=1", "A2SELLER", "ATVPDKIKX0DER");
            string asin = aws.GetItemASINByID("724384960650");
            Assert.Equal("B00TESTCD1", asin);

            CorpPOCO.Item ai = aws.GetItemByASIN(asin, out string errMsg);
            Assert.Equal("", errMsg);
            Assert.Equal("Kind of Blue", ai.Name);
            Assert.Equal("Miles Davis", ai.Description);
            Assert.Equal("Audio CD", ai.Description2);
            Assert.Equal("Columbia", ai.Manufacturer);
            Assert.Equal(18.98m, ai.RetailPrice);
            Assert.Equal(11.75m, ai.Price);
            Assert.Equal(6.20m, ai.UsedPrice);
        }

        [Fact]
        public void UnknownItemsGiveNoAsinAndNoItemAndAWrongSecretIsRefused()
        {
            var aws = new AmazonProducts("AKIAKEY1", "secret+/key=1", "A2SELLER", "ATVPDKIKX0DER");
            Assert.Equal("", aws.GetItemASINByID("000000000000"));
            Assert.Null(aws.GetItemByASIN("B000000000", out string errMsg));
            Assert.Contains("Invalid ASIN", errMsg);

            var wrong = new AmazonProducts("AKIAKEY1", "other", "A2SELLER", "ATVPDKIKX0DER");
            Assert.Throws<InvalidOperationException>(() => wrong.GetItemASINByID("724384960650"));
            Assert.Null(wrong.GetItemByASIN("B00TESTCD1", out errMsg));
            Assert.Contains("signature", errMsg);
        }
    }
}
