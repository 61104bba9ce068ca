/*
 * Builds a fixed-width purchase-order text file from header fields and line items, and copies
 * acknowledgement summary and item rows between an Entity Framework context and plain objects. The
 * order class takes header values through properties and items through AddItem. CreateOrderFile
 * then writes the records in a fixed sequence: ST, HDR, optional 11/12 comment and 20 promo
 * records, 21, the per-item 40/41/46 records, then SUM and TRL. One running sequence counter is
 * shared by every record it writes. Two date setters raise private flags that decide whether the
 * HDR carries those dates. The summary class loads a summary and its items by PO number in its
 * constructor, and SaveOrUpdate writes the summary and then replaces the item rows.
 */
using System;
using System.IO;
using System.Linq;
using System.Collections.Generic;

namespace StoreClasses
{
    public class IngramPOs
    {
        private long mlngPOFulfil;
        private DateTime mdteCreationDate;
        private string mstrFileName;
        private string mstrStoreSAN;
        private string mstrStoreName;
        private string mstrFormatVer;
        private string mstrRecSAN;
        private string mstrVendorFlag;
        /// <summary>
        /// PO number repeated in every record after ST, left-justified and space-padded to 22
        /// characters by PadString2.
        /// </summary>
        private int mintPONum;
        private DateTime mdteOrderDate;
        private DateTime mdteBOCancelDate;
        /// <summary>
        /// Only the constructor sets this false and only the POBOCancelDate setter sets it true, so
        /// once a cancel date is assigned it stays in the HDR for the life of the object.
        /// </summary>
        private bool mblnBOCD;
        private string mstrBOCode;
        private bool mblnSplitLine;
        private bool mblnDropShipInd;
        private bool mblnBillToInd;
        private DateTime mdteDNShipBeforeDate;
        /// <summary>
        /// Same pattern as mblnBOCD, driven by the PODNShipBeforeDate setter; it chooses between
        /// the date plus six spaces and twelve spaces in the HDR.
        /// </summary>
        private bool mblnDNSBD;
        private string mstrCustBillTo;
        /// <summary>
        /// Starts as "" so CreateOrderFile can read its Length. Its length picks zero, one or two
        /// comment records, split at 51 characters: with 120 characters, type 11 gets characters 0
        /// to 50 and type 12 gets 51 to 101, and the remaining 18 are not written.
        /// </summary>
        private string mstrCustCommInfo;
        private string mstrSpecialHandling;
        private string mstrShipToAcc;
        private string mstrPOType;
        private string mstrOrderType;
        private string mstrWarehouseCode;
        private string mstrBOHoldRelease;
        private bool mblnGreenlight;
        private bool mblnDCPairs;
        private string mstrConfType;
        private string mstrShipToPassword;
        private string mstrShippingInstr;

        /// <summary>
        /// Kept in step with mPO_ItemInfo by AddItem. CreateOrderFile loops up to this count and
        /// writes it into both SUM and TRL.
        /// </summary>
        private int mintNumLineItems;
        private string mstrShipToName;
        private string mstrShipToAdd1;
        private string mstrShipToAdd2;
        private string mstrShipToPhone;
        private string mstrShipToZip;
        private string mstrShipToState;
        private string mstrShipToCity;

        /// <summary>
        /// Holds struct values, so each entry is a copy, and changing the local after Add does not
        /// alter the list.
        /// </summary>
        private List<POItemInfoType> mPO_ItemInfo;

        // Acknowledgement Data Class members
        private bool mblnACK_Received;
        private string mstrACK_SourceSAN;
        private string mstrACK_SourceSuffix;
        private string mstrACK_SourceName;
        private DateTime mdteACK_CreateDate;
        private string mstrACK_ECU;
        private string mstrACK_FileName;
        private string mstrACK_FormatVer;
        private string mstrACK_DestSAN;
        private string mstrACK_DestSuffix;
        private string mstrACK_ConfType;
        private string mstrACK_TOC;
        private int mintACK_CustPONum;
        private string mstrACK_CustShipTo;
        private string mstrACK_IngramSAN;
        private string mstrACK_POStatus;
        private DateTime mdteACK_ACKDate;
        private DateTime mdteACK_PODate;
        private DateTime mdteACK_POCancelDate;
        private string mstrACK_VendorMessage;
        /// <summary>
        /// Read only through the indexed ACKItem accessors below.
        /// </summary>
        private List<ACKItemInfoType> mACK_ItemInfo;
        private int mintACK_TotalLineItems;
        private long mlngACK_TotalUnitsAcked;

        private string ERR_PO_NOEXIST = "The purchase order you are attempting to retrieve does not exist";

        /// <summary>
        /// Starts as "" in the constructor. A non-empty value adds one type 20 record. A null value
        /// makes Length throw in CreateOrderFile, which then returns 0.
        /// </summary>
        private string mstrPromoCode;
        /// <summary>
        /// When true, CreateOrderFile adds three type 46 sticker records after each item's 40 (and
        /// 41) records.
        /// </summary>
        private bool mblnStickering;


        public DateTime POCreationDate
        {
            get { return mdteCreationDate; }
            set { mdteCreationDate = value; }
        }
        public string POFileName
        {
            get { return mstrFileName; }
            set { mstrFileName = value; }
        }
        public string POStoreSAN
        {
            get { return mstrStoreSAN; }
            set { mstrStoreSAN = value; }
        }
        public string POSPromoCode {get { return mstrPromoCode; } set { mstrPromoCode = value; } }
        public bool POSStickering { get { return mblnStickering; } set { mblnStickering = value; } }
        public string POStoreName
        {
            get { return mstrStoreName; }
            set { mstrStoreName = value; }
        }
        public string POFormatVer
        {
            get { return mstrFormatVer; }
            set { mstrFormatVer = value; }
        }
        public string PORecSAN
        {
            get { return mstrRecSAN; }
            set { mstrRecSAN = value; }
        }
        public string POVendorFlag
        {
            get { return mstrVendorFlag; }
            set { mstrVendorFlag = value; }
        }
        public int PONumber
        {
            get { return mintPONum; }
            set { mintPONum = value; }
        }
        public DateTime POOrderDate
        {
            get { return mdteOrderDate; }
            set { mdteOrderDate = value; }
        }
        public DateTime POBOCancelDate
        {
            get { return mdteBOCancelDate; }
            // Setting the date also raises mblnBOCD, which is what makes the HDR record include
            // it.
            set { mblnBOCD = true; mdteBOCancelDate = value; }
        }
        public string POBOCode
        {
            get { return mstrBOCode; }
            set { mstrBOCode = value; }
        }
        public bool POSplitline
        {
            get { return mblnSplitLine; }
            set { mblnSplitLine = value; }
        }
        public bool PODropShipInd
        {
            get { return mblnDropShipInd; }
            set { mblnDropShipInd = value; }
        }
        public bool POBillToInd
        {
            get { return mblnBillToInd; }
            set { mblnBillToInd = value; }
        }
        /// <summary>
        /// Works like POBOCancelDate: assigning raises mblnDNSBD. Reading before any assignment
        /// returns DateTime.MinValue.
        /// </summary>
        public DateTime PODNShipBeforeDate
        {
            get { return mdteDNShipBeforeDate; }
            set { mblnDNSBD = true; mdteDNShipBeforeDate = value; }
        }
        /// <summary>
        /// Written into the HDR as is, without PadString2, so its length shifts every later HDR
        /// field. A null value adds nothing, because string concatenation treats null as empty.
        /// </summary>
        public string POCustBillTo
        {
            get { return mstrCustBillTo; }
            set { mstrCustBillTo = value; }
        }
        public string POCustCommInfo
        {
            get { return mstrCustCommInfo; }
            set { mstrCustCommInfo = value; }
        }
        public string POSpecialHandling
        {
            get { return mstrSpecialHandling; }
            set { mstrSpecialHandling = value; }
        }
        public string POShipToAcc
        {
            get { return mstrShipToAcc; }
            set { mstrShipToAcc = value; }
        }
        /// <summary>
        /// The value "3" adds "SC" to the file name. The value is also written unpadded into the
        /// type 21 record.
        /// </summary>
        public string POType
        {
            get { return mstrPOType; }
            set { mstrPOType = value; }
        }
        public string POOrderType
        {
            get { return mstrOrderType; }
            set { mstrOrderType = value; }
        }
        public string POWareHouseCode
        {
            get { return mstrWarehouseCode; }
            set { mstrWarehouseCode = value; }
        }
        /// <summary>
        /// Written unpadded into the type 21 record, as are POShipToAcc and POConfType, so their
        /// lengths set the positions of the fields after them.
        /// </summary>
        public string POBOHoldRelease
        {
            get { return mstrBOHoldRelease; }
            set { mstrBOHoldRelease = value; }
        }
        public bool POGreenLight
        {
            get { return mblnGreenlight; }
            set { mblnGreenlight = value; }
        }
        public bool PODCPairs
        {
            get { return mblnDCPairs; }
            set { mblnDCPairs = value; }
        }
        public string POConfType
        {
            get { return mstrConfType; }
            set { mstrConfType = value; }
        }
        /// <summary>
        /// Must be set before CreateOrderFile, because PadString2 throws on null. The same holds
        /// for POShippingInstr, POOrderType, POWareHouseCode, POBOCode and POStoreName, none of
        /// which the constructor initialises.
        /// </summary>
        public string POShipToPassword
        {
            get { return mstrShipToPassword; }
            set { mstrShipToPassword = value; }
        }
        public string POShippingInstr
        {
            get { return mstrShippingInstr; }
            set { mstrShippingInstr = value; }
        }

        public bool ACKReceived
        {
            get { return mblnACK_Received; }
            set { mblnACK_Received = value; }
        }
        public string ACKSourceSAN
        {
            get { return mstrACK_SourceSAN; }
            set { mstrACK_SourceSAN = value; }
        }
        public string ACKSourceSuffix
        {
            get { return mstrACK_SourceSuffix; }
            set { mstrACK_SourceSuffix = value; }
        }
        public string ACKSourceName
        {
            get { return mstrACK_SourceName; }
            set { mstrACK_SourceName = value; }
        }
        public DateTime ACKCreationDate
        {
            get { return mdteACK_CreateDate; }
            set { mdteACK_CreateDate = value; }
        }
        public string ACKECU
        {
            get { return mstrACK_ECU; }
            set { mstrACK_ECU = value; }
        }
        public string ACKFileName
        {
            get { return mstrACK_FileName; }
            set { mstrACK_FileName = value; }
        }
        public string ACKFormatVer
        {
            get { return mstrACK_FormatVer; }
            set { mstrACK_FormatVer = value; }
        }
        public string ACKDestSAN
        {
            get { return mstrACK_DestSAN; }
            set { mstrACK_DestSAN = value; }
        }
        public string ACKConfType
        {
            get { return mstrACK_ConfType; }
            set { mstrACK_ConfType = value; }
        }
        public string ACKTOC
        {
            get { return mstrACK_TOC; }
            set { mstrACK_TOC = value; }
        }
        public int ACKCustPONum
        {
            get { return mintACK_CustPONum; }
            set { mintACK_CustPONum = value; }
        }
        public string ACKCustShipTo
        {
            get { return mstrACK_CustShipTo; }
            set { mstrACK_CustShipTo = value; }
        }
        public string ACKIngramSAN
        {
            get { return mstrACK_IngramSAN; }
            set { mstrACK_IngramSAN = value; }
        }
        public string ACKPOStatus
        {
            get { return mstrACK_POStatus; }
            set { mstrACK_POStatus = value; }
        }
        public DateTime ACKDate
        {
            get { return mdteACK_ACKDate; }
            set { mdteACK_ACKDate = value; }
        }
        public DateTime ACKPODate
        {
            get { return mdteACK_PODate; }
            set { mdteACK_PODate = value; }
        }
        public DateTime ACKPOCancelDate
        {
            get { return mdteACK_POCancelDate; }
            set { mdteACK_POCancelDate = value; }
        }
        public string ACKVendorMessage
        {
            get { return mstrACK_VendorMessage; }
            set { mstrACK_VendorMessage = value; }
        }
        public int ACKNumLineItems
        {
            get { return mintACK_TotalLineItems; }
            set { mintACK_TotalLineItems = value; }
        }

        /// <summary>
        /// These accessors index mACK_ItemInfo directly, so an index outside the list throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        public double ACKItemPrice(int intIndex)
        {
            return mACK_ItemInfo[intIndex].dblPrice;
        }

        public string ACKItemNum(int intIndex)
        {
            return mACK_ItemInfo[intIndex].strItemNum;
        }

        public string ACKItemStatus(int intIndex)
        {
            return mACK_ItemInfo[intIndex].strStatus;
        }

        public bool StockCheckPO = false;

        public int TruePONumber;

        /// <summary>
        /// Appends one line item. dblPrice and dblSellPrice default to -1.0 as the "not supplied"
        /// marker. Any exception is swallowed and reported as false.
        /// </summary>
        public bool AddItem(string strItemNum, int intItemQuan, double dblPrice = -1.0, double dblSellPrice = -1.0, string ItemName = "")
        {
           
            try
            {
                // POItemInfoType is a struct, so Add below stores a copy of this local.
                POItemInfoType POItem;
                POItem = new POItemInfoType();
                POItem.strItemNum = strItemNum;
                // The int quantity is widened to double. CreateOrderFile later converts it back
                // with ToString and a cast to long.
                POItem.dblQuanOrdered = intItemQuan;
                POItem.dblSellPrice = dblSellPrice;
                POItem.dblPrice = dblPrice;
                POItem.strItemName = ItemName;
                mPO_ItemInfo.Add(POItem);
                // The count is raised only after Add succeeds, so if Add throws the count and the
                // list stay equal.
                mintNumLineItems++;

                return true;
            }
            catch
            {
                return false;
            }
        }  // AddItem

        /// <summary>
        /// Writes the order as fixed-width records. Each record starts with a two-digit record type
        /// and a five-digit zero-padded sequence number. Returns 1 when the file was written and
        /// closed, and 0 on any exception.
        /// </summary>
        public int CreateOrderFile(string StoreName, string Path)
        {
            string strLine;
            long lngSegmentCount;
            long lngPIDCount;
            long lngCTPCount;
            long lngHeaderCount;
            long lngQuantityTotal;
            // Each record is followed by Environment.NewLine while this stays true; it is assigned
            // again inside the try.
            bool blnNewLine = true;
            int intCount;
            StreamWriter objFile;
            int intReturn;
            try
            {
                strLine = "";
                blnNewLine = true;
                // Starts at 1 to match the literal sequence 00001 inside the ST record's
                // "0000001".
                lngSegmentCount = 1;

                // The name is store SAN + PO number + creation date as MMddyy. Example: SAN
                // "1111111" with PO 42 gives "111111142" followed by six date digits.
                POFileName = POStoreSAN + PONumber.ToString() + POCreationDate.ToString("MMddyy");

                // Type 3 orders carry "SC" in the file name and in the ST record.
                if (POType == "3")
                    POFileName = POFileName + "SC";
                // Path is concatenated directly with the file name, so it must end with a
                // directory separator. This StreamWriter constructor creates the file or
                // overwrites an existing one.
                objFile = new System.IO.StreamWriter(Path + POFileName);
                //  Start building the ST segment.
                strLine = strLine + "0000001" + POStoreSAN + "     " + PadString2(POStoreName, 13, 0);
                // The file name here already includes the "SC" suffix for type 3 orders;
                // PadString2 cuts it to 22 characters or space-pads it to 22.
                strLine = strLine + POCreationDate.ToString("yyMMdd") + PadString2(POFileName, 22, 0);
                
                    // The constructor supplies the defaults for these three fields. They are not
                    // padded, so their lengths set the width of the end of the ST record.
                    strLine = strLine + this.POFormatVer + PORecSAN + "     " + this.POVendorFlag + "    ";
              


                objFile.Write(strLine + (blnNewLine ? Environment.NewLine : ""));
                // From here on lngSegmentCount holds the sequence of the last record written, and
                // each later record increments it before writing. HDR uses the literal "1000002"
                // (type 10, sequence 00002), so the counter must be 2 at this point.
                lngSegmentCount = lngSegmentCount + 1;

                //  Start building the HDR segment.
                lngHeaderCount = 1;
                // The HDR sequence is hard-coded, so any record added before the HDR would have to
                // change this literal and the starting counter together.
                strLine = "1000002" + PadString2(PONumber.ToString(), 22, 0) + POCustBillTo + this.PORecSAN;
                strLine = strLine + POOrderDate.ToString("yyMMdd");
                // The cancel date is written only after the POBOCancelDate setter has run, since
                // that setter raises mblnBOCD. Otherwise six spaces keep the field width.
                if (mblnBOCD)
                    strLine = strLine + POBOCancelDate.ToString("yyMMdd");
                else
                    strLine = strLine + "      ";
                // PadString2 with length 1 keeps only the first character of POBOCode, or supplies
                // one space when it is empty.
                strLine = strLine + PadString2(POBOCode, 1, 0) + SetYN(POSplitline) + "         " + SetYN(PODropShipInd);
                strLine = strLine + SetYN(POBillToInd);
                if (mblnDNSBD)
                {
                    // The date plus six spaces, or twelve spaces, keep this tail the same width
                    // either way.
                    strLine = strLine + PODNShipBeforeDate.ToString("yyMMdd") + "      ";
                }
                else
                {
                    strLine = strLine + "            ";
                }
                // lngHeaderCount is 1 at this point for the HDR itself; each type 11 and 12 record
                // below adds one, and the TRL reports the total.
                objFile.Write(strLine + (blnNewLine ? Environment.NewLine : ""));

                //  Start building the PID segment
                if (POCustCommInfo.Length > 0)
                {
                    lngSegmentCount = lngSegmentCount + 1;
                    lngHeaderCount = lngHeaderCount + 1;
                    // Each comment record is type 11 or 12, the zero-padded sequence, the PO
                    // number in 22 and the text in 51. For example, counter 3 becomes "00003".
                    strLine = "11" + PadString2(lngSegmentCount.ToString(), 5, 1, '0') + PadString2(PONumber.ToString(), 22, 0) + PadString2((POCustCommInfo.Length > 51 ? POCustCommInfo.Substring(0, 51) : POCustCommInfo), 51, 0);

                    objFile.Write(strLine + (blnNewLine ? Environment.NewLine : ""));
                }
                if (POCustCommInfo.Length > 51)
                {
                    lngSegmentCount = lngSegmentCount + 1;
                    lngHeaderCount = lngHeaderCount + 1;
                    // Math.Min caps the second piece at 51. With 80 characters, Substring(51, 29)
                    // takes the last 29, and PadString2 pads them back to 51.
                    strLine = "12" + PadString2(lngSegmentCount.ToString(), 5, 1, '0') + PadString2(PONumber.ToString(), 22, 0) + PadString2(POCustCommInfo.Substring(51, Math.Min(51, POCustCommInfo.Length - 51)), 51, 0);

                    objFile.Write(strLine + (blnNewLine ? Environment.NewLine : ""));
                }
                // lngPIDCount counts the type 20 and 21 records for the trailer.
                lngPIDCount = 0;

                //  Start building the PID segment
                if (POSPromoCode.Length > 0 )
                {
                    // The counter rises before the record is built, so the promo record takes the
                    // next sequence after the HDR or comment records.
                    lngSegmentCount = lngSegmentCount + 1;
                    lngPIDCount = lngPIDCount + 1;
                    strLine = "20" + PadString2(lngSegmentCount.ToString(), 5, 1, '0') + PadString2(PONumber.ToString(), 22, 0);

                    // The literal "5" plus the code fill 30 characters, so only the first 29
                    // characters of the promo code survive.
                    strLine = strLine + PadString2("5" + this.POSPromoCode, 30, 0) + "                     ";

                    objFile.Write(strLine + (blnNewLine ? Environment.NewLine : ""));
                }

                {
                    // These braces form a plain block, not a condition, so the type 21 record is
                    // written for every order.
                    lngSegmentCount = lngSegmentCount + 1;
                    lngPIDCount = lngPIDCount + 1;
                    strLine = "21" + PadString2(lngSegmentCount.ToString(), 5, 1, '0') + PadString2(PONumber.ToString(), 22, 0);
                    // POShipToAcc and POType go in unpadded, directly after the PO number.
                    strLine = strLine + POShipToAcc + POType;
                    strLine = strLine + PadString2(this.POOrderType, 2, 0) + PadString2(this.POWareHouseCode, 1, 0) + this.POBOHoldRelease + SetYN(this.POGreenLight) + SetYN(this.PODCPairs);
                    // The password is cut or padded to 8 and the shipping instruction to 25,
                    // followed by three trailing spaces.
                    strLine = strLine + this.POConfType + PadString2(this.POShipToPassword, 8, 0) + PadString2(this.POShippingInstr, 25, 0) + "   ";

                    objFile.Write(strLine + (blnNewLine ? Environment.NewLine : ""));
                }

                //  Finish building the HDR segment
                lngQuantityTotal = 0;
                // Counts every detail record (types 40, 41 and 46) for the TRL; lngQuantityTotal
                // sums the ordered quantities for SUM and TRL.
                lngCTPCount = 0;

                // Loops over mintNumLineItems rather than the list's Count; AddItem keeps the two
                // equal.
                for (intCount = 0; intCount < mintNumLineItems; intCount++)
                {
                    lngSegmentCount = lngSegmentCount + 1;
                    lngCTPCount = lngCTPCount + 1;
                    strLine = "40" + PadString2(lngSegmentCount.ToString(), 5, 1, '0') + PadString2(PONumber.ToString(), 22, 0);
                    // Twenty-two spaces come before the item number, which is cut or padded to 20
                    // characters.
                    strLine = strLine + "                      " + PadString2(mPO_ItemInfo[intCount].strItemNum, 20, 0);
                    // The quantity is zero-padded to 3 characters. PadString2 cuts longer text, so
                    // 1250 would be written as "125"; quantities must stay within 999.
                    strLine = strLine + PadString2(mPO_ItemInfo[intCount].dblQuanOrdered.ToString(), 3, 1, '0') + "      ";

                    objFile.Write(strLine + (blnNewLine == true ? Environment.NewLine : ""));
                    // The cast to long drops any fraction. AddItem stores an int quantity, so none
                    // exists.
                    lngQuantityTotal = lngQuantityTotal + ((long)mPO_ItemInfo[intCount].dblQuanOrdered);

                    // -1.0 is AddItem's default for "no price supplied". The type 41 price record
                    // is written only for an explicitly given price.
                    if (mPO_ItemInfo[intCount].dblPrice != -1.0)
                    {
                        lngSegmentCount = lngSegmentCount + 1;
                        lngCTPCount = lngCTPCount + 1;
                        strLine = "41" + PadString2(lngSegmentCount.ToString(), 5, 1, '0') + PadString2(PONumber.ToString(), 22, 0);
                        // The price uses default double formatting, so the number of decimals
                        // follows the value: 12.5 gives "12.5", zero-padded to "000012.5", and
                        // 9.99 gives "00009.99". The decimal separator follows the current
                        // culture.
                        strLine = strLine + PadString2(mPO_ItemInfo[intCount].dblPrice.ToString(), 8, 1, '0') + "      ";
                        strLine = strLine + "                                     ";

                        objFile.Write(strLine + (blnNewLine == true ? Environment.NewLine : ""));
                    }

                    // With stickering on, each item gets three type 46 records. The first holds
                    // the store name right-justified in 34. The second holds the item name in 25
                    // plus the sell price as currency right-justified in 9. The third holds "SK"
                    // plus the item number in 37.
                    if (mblnStickering)
                        {
                            // Each of the three sticker records takes its own sequence number and
                            // adds one to lngCTPCount, so stickering adds three detail records per
                            // item.
                            lngSegmentCount = lngSegmentCount + 1;
                            lngCTPCount = lngCTPCount + 1;
                            strLine = "46" + PadString2(lngSegmentCount.ToString(), 5, 1, '0') + PadString2(PONumber.ToString(), 22, 0);
                            // Uses the StoreName parameter, not POStoreName, right-justified with
                            // spaces in 34 characters.
                            strLine = strLine + PadString2(StoreName, 34, 1) + "                 ";

                            objFile.Write(strLine + (blnNewLine == true ? Environment.NewLine : ""));

                        lngSegmentCount = lngSegmentCount + 1;
                        lngCTPCount = lngCTPCount + 1;
                        strLine = "46" + PadString2(lngSegmentCount.ToString(), 5, 1, '0') + PadString2(PONumber.ToString(), 22, 0);
                        // The "C" format follows the current culture, so the symbol and separators
                        // depend on the machine. Under en-US, 12.5 becomes "$12.50".
                        strLine = strLine + PadString2(this.mPO_ItemInfo[intCount].strItemName, 25, 0) + PadString2(this.mPO_ItemInfo[intCount].dblSellPrice.ToString("C"), 9, 1) + "                 ";

                        objFile.Write(strLine + (blnNewLine == true ? Environment.NewLine : ""));

                        lngSegmentCount = lngSegmentCount + 1;
                        lngCTPCount = lngCTPCount + 1;
                        strLine = "46" + PadString2(lngSegmentCount.ToString(), 5, 1, '0') + PadString2(PONumber.ToString(), 22, 0);
                        // Two characters go to "SK", so only the first 35 characters of the item
                        // number remain within the 37.
                        strLine = strLine + PadString2("SK" + this.mPO_ItemInfo[intCount].strItemNum, 37, 0) + "                 ";

                        objFile.Write(strLine + (blnNewLine == true ? Environment.NewLine : ""));
                    }
                }

                //  Start building the SUM segment
                lngSegmentCount = lngSegmentCount + 1;
                // SUM takes the next sequence, and the field after the PO number repeats the count
                // of every record before it.
                strLine = "50" + PadString2(lngSegmentCount.ToString(), 5, 1, '0') + PadString2(PONumber.ToString(), 22, 0);
                // Example: ST 1, HDR 2, type 21 at 3 and one type 40 at 4 give SUM sequence 5, so
                // "00004" is written here, followed by the item count padded to 10.
                strLine = strLine + PadString2((lngSegmentCount - 1).ToString(), 5, 1, '0') + PadString2(this.mintNumLineItems.ToString(), 10, 1, '0');
                strLine = strLine + PadString2(lngQuantityTotal.ToString(), 10, 1, '0') + "                          ";

                objFile.Write(strLine + (blnNewLine == true ? Environment.NewLine : ""));

                //  Start building the TRL segment
                lngSegmentCount = lngSegmentCount + 1;
                // The TRL carries the final sequence and has no PO number field.
                strLine = "90" + PadString2(lngSegmentCount.ToString(), 5, 1, '0');
                // The item count is zero-padded to 13, and the fixed literals between the counts
                // are written unchanged.
                strLine = strLine + PadString2(mintNumLineItems.ToString(), 13, 1, '0') + "00001";
                strLine = strLine + PadString2(lngQuantityTotal.ToString(), 10, 1, '0');
                // lngHeaderCount counts the HDR plus the comment records, and lngPIDCount counts
                // the type 20 and 21 records, each zero-padded to 5.
                strLine = strLine + "00001" + PadString2(lngHeaderCount.ToString(), 5, 1, '0') + PadString2(lngPIDCount.ToString(), 5, 1, '0');
                // lngCTPCount counts the detail records of types 40, 41 and 46.
                strLine = strLine + "00000" + PadString2(lngCTPCount.ToString(), 5, 1, '0') + "0000100000";

                objFile.Write(strLine + (blnNewLine == true ? Environment.NewLine : ""));

                // Close flushes the buffered text to disk. Until this runs, the file may be
                // incomplete.
                objFile.Close();

                // Only reached after every record is written and the file is closed.
                intReturn = 1;
            }
            
            catch
            {
                // Any failure gives 0, including a null field in PadString2 or an invalid path,
                // and no error detail is kept.
                intReturn = 0;
            }

            return intReturn;
        }

        /// <summary>
        /// Fixed-width field helper. Longer input is cut to intDesiredStringLength from the left.
        /// Shorter input is padded with strPad: intJustify 0 pads on the right, any other value
        /// pads on the left. Examples: ("42", 5, 1, '0') gives "00042"; ("ABCDEFG", 3, 0) gives
        /// "ABC". A null strString throws, and CreateOrderFile's catch turns that into a 0 return.
        /// </summary>
        private string PadString2(string strString, int intDesiredStringLength, int intJustify, char strPad = ' ')
        {
            // A null strString throws NullReferenceException here.
            int intStringLength = strString.Length;

            // Cutting keeps the leftmost characters whichever way intJustify points.
            if (intDesiredStringLength < intStringLength)
                return strString.Substring(0, intDesiredStringLength);

            // This is zero or more here because of the check above. When the length already
            // matches, the pad string is empty and the input comes back unchanged.
            int intLength = intDesiredStringLength - intStringLength;
            string strReturn = new string(strPad, intLength);

            // Only 0 means left-justified text with padding on the right. Every other value, such
            // as the 1 used for numbers, pads on the left.
            if (intJustify == 0)
                return strString + strReturn;
            else
                return strReturn + strString;
        }

        /// <summary>
        /// Flag fields in the file are single characters: Y for true, N for false.
        /// </summary>
        private string SetYN(bool blnVar)
        {
            if (blnVar)
                return "Y";
            else
                return "N";
        }

        /// <summary>
        /// One acknowledged line: the item number, the ordered quantity, the status, the primary
        /// and secondary ship quantities with their warehouses, a discount code and a price.
        /// </summary>
        private struct ACKItemInfoType
        {
            public string strItemNum;
            public double dblLineItem;
            public double dblQuan_Ordered;
            public string strStatus;
            public double dblPrimary_Quan;
            public string strPrimary_Warehouse;
            public double dblSec_Quan;
            public string strSec_Warehouse;
            public string strDiscount_Code;
            public double dblPrice;
        }

        /// <summary>
        /// One ordered line as AddItem stores it. A price of -1.0 marks a value that was not
        /// supplied.
        /// </summary>
        private struct POItemInfoType
        {
            public string strItemNum;
            public double dblQuanOrdered;
            public double dblPrice;
            public double dblSellPrice;
            public string strItemName;
        }

        /// <summary>
        /// These defaults fill the ST record's format version, receiver SAN and vendor flag. Both
        /// optional-date flags start false, so those HDR fields stay blank until set.
        /// </summary>
        public IngramPOs()
        {
            // Both lists must exist before AddItem or the ACK accessors run.
            mPO_ItemInfo = new List<POItemInfoType>();
            mACK_ItemInfo = new List<ACKItemInfoType>();
            // Both strings start empty because CreateOrderFile reads their Length without a null
            // check.
            mstrPromoCode = "";
            mstrCustCommInfo = "";
            mlngPOFulfil = 0;
            mintNumLineItems = 0;
            POFormatVer = "F01";
            // This default is written unpadded into the ST record and into the HDR.
            PORecSAN = "1697978";
            POVendorFlag = "I";
            PODropShipInd = false;
            POBillToInd = false;
            mblnBOCD = false;
            mblnDNSBD = false;
        }
    }

    /// <summary>
    /// Loads the acknowledgement summary and its items for one PO number. Items are loaded even
    /// when no summary row exists; the summary properties then keep their defaults.
    /// </summary>
    public class IngramPOASummary
    {
        /// <summary>
        /// Each instance holds the context returned by EntityUtility.getEntities(). The constructor
        /// and SaveOrUpdate both query and save through it.
        /// </summary>
        Models.esc_v20Entities1 db = EntityUtility.getEntities();

        /// <summary>
        /// Looks up the summary row by PO number and then copies every matching item row into
        /// Items.
        /// </summary>
        public IngramPOASummary(int mPONumber)
        {
            // Count() and First() run as two queries. When several rows share the PO number, the
            // first match is used.
            if (db.Ingram_POA_Summary.Where(z => z.PO_Number == mPONumber).Count() > 0)
            {
                Models.Ingram_POA_Summary M = db.Ingram_POA_Summary.Where(z => z.PO_Number == mPONumber).First();
                // With no matching row these properties keep their defaults: PONumber stays 0 and
                // the strings stay null.
                this.PONumber = M.PO_Number;
                this.POStatus = M.PO_Status;
                this.VendorMessage = M.Vendor_Message;
                this.TotalLineItems = M.Total_LineItems;
                this.StoreID = M.Store_ID;

            }
            // Items is always created, so it is an empty list when the PO has no item rows.
            this.Items = new List<IngramPOAItem>();

            // The query runs when the foreach enumerates it.
            var Q =
                db.Ingram_POA_Items.Where(z => z.PO_Number == mPONumber);
            // Every matching row becomes one IngramPOAItem, and each column is copied one to one.
            foreach (Models.Ingram_POA_Items I in Q)
            {
                IngramPOAItem Item = new IngramPOAItem()
                {
                    DiscountCode = I.Discount_Code,
                    ItemNum = I.ItemNum,
                    LineItem = I.LineItem,
                    POAStatus = I.POA_Status,
                    PONumber = I.PO_Number,
                    Price = I.Price,
                    PrimShipQuan = I.Prim_Ship_Quan,
                    PrimWarehouse = I.Prim_Warehouse,
                    QuanOrdered = I.Quan_Ordered,
                    SecShipQuan = I.Sec_Ship_Quan,
                    SecWarehouse = I.Sec_Warehouse,
                    StoreID = I.Store_ID
                };
                this.Items.Add(Item);
            }

        }

        /// <summary>
        /// SaveOrUpdate writes this list back in full, so removing an entry here removes that row
        /// on the next save.
        /// </summary>
        public List<IngramPOAItem> Items { get; set; }
        public int PONumber { get; set; }
        public string POStatus { get; set; }
        public string VendorMessage { get; set; }
        /// <summary>
        /// Nullable to match the column, so null is kept rather than turned into 0.
        /// </summary>
        public Double? TotalLineItems { get; set; }
        public string StoreID { get; set; }

        /// <summary>
        /// Updates or inserts the summary row keyed by PONumber, then replaces every item row for
        /// that PO. The summary save, the raw delete and the final SaveChanges each commit on their
        /// own. An exception part-way still returns false, with earlier writes kept.
        /// </summary>
        public bool SaveOrUpdate()
        {
            try
            {
                // Decides between updating the existing summary row and inserting a new one, using
                // the same Count-then-First lookup as the constructor.
                if (db.Ingram_POA_Summary.Where(z => z.PO_Number == this.PONumber).Count() > 0)
                {
                    Models.Ingram_POA_Summary Item = db.Ingram_POA_Summary.Where(z => z.PO_Number == this.PONumber).First();
                    // PO_Number is the lookup key, so this assignment keeps the same value.
                    Item.PO_Number = this.PONumber;
                    Item.PO_Status = this.POStatus;
                    Item.Vendor_Message = this.VendorMessage;
                    Item.Total_LineItems = this.TotalLineItems;
                    Item.Store_ID = this.StoreID;

                    // Marking the entity Modified updates every mapped column, changed or not.
                    db.Entry(Item).State = System.Data.Entity.EntityState.Modified;
                    // This save commits the summary on its own, before the item rows are deleted.
                    db.SaveChanges();
                } else
                {
                    // Insert path, taken when no summary row has this PO number.
                    Models.Ingram_POA_Summary Item = new Models.Ingram_POA_Summary();
                    Item.PO_Number = this.PONumber;
                    Item.PO_Status = this.POStatus;
                    Item.Vendor_Message = this.VendorMessage;
                    Item.Total_LineItems = this.TotalLineItems;
                    Item.Store_ID = this.StoreID;
                    db.Ingram_POA_Summary.Add(Item);
                    db.Entry(Item).State = System.Data.Entity.EntityState.Added;
                    db.SaveChanges();
                }

                /// Remove all current items for this PO
                db.Database.ExecuteSqlCommand("delete from ingram_poa_items where po_number = {0}", this.PONumber.ToString());

                // Writes back the rows loaded for this PO and those the caller added, each with its
                // own PONumber.
                foreach (IngramPOAItem X in Items)
                {
                    // Each row gets a new entity built from the in-memory item, because the delete
                    // has already removed the stored rows.
                    Models.Ingram_POA_Items Item = new Models.Ingram_POA_Items()
                    {
                        Discount_Code = X.DiscountCode,
                        ItemNum = X.ItemNum,
                        LineItem = X.LineItem,
                        POA_Status = X.POAStatus,
                        PO_Number = X.PONumber,
                        Price = X.Price,
                        Prim_Ship_Quan = X.PrimShipQuan,
                        Prim_Warehouse = X.PrimWarehouse,
                        Quan_Ordered = X.QuanOrdered,
                        Sec_Ship_Quan = X.SecShipQuan,
                        Sec_Warehouse = X.SecWarehouse,
                        Store_ID = X.StoreID
                    };
                    // Each Add only queues an insert. Nothing reaches the database until the
                    // SaveChanges below.
                    db.Ingram_POA_Items.Add(Item);
                }
                // One SaveChanges inserts all queued item rows. With an empty Items list the PO is
                // left with no item rows.
                db.SaveChanges();

                // True only when the summary save, the delete and the item inserts all complete.
                return true;
            }
            catch
            {
                return false;
            }
        }
    }

    /// <summary>
    /// Plain holder for one acknowledgement item row. The nullable types match the mapped columns,
    /// and SaveOrUpdate copies it back to an entity field by field.
    /// </summary>
    public class IngramPOAItem
    {
        Models.esc_v20Entities1 db = EntityUtility.getEntities();

        public int PONumber { get; set; }
        public string ItemNum { get; set; }
        public int LineItem { get; set; }
        public Double? QuanOrdered { get; set; }
        public string POAStatus { get; set; }
        public Double? PrimShipQuan { get; set; }
        public string PrimWarehouse { get; set; }
        public Double? SecShipQuan { get; set; }
        public string SecWarehouse { get; set; }
        public string DiscountCode { get; set; }
        public decimal? Price { get; set; }
        public string StoreID { get; set; }
    }

    /// <summary>
    /// Plain holder for one ordered item: the PO number, item number, line number, quantity, an
    /// optional price and the store ID.
    /// </summary>
    public class IngramPOItem
    {
        Models.esc_v20Entities1 db = EntityUtility.getEntities();

        public int PONumber { get; set; }
        public string ItemNum { get; set; }
        public int LineItem { get; set; }
        public double QuanOrdered { get; set; }
        public decimal? Price { get; set; }
        public string StoreID { get; set; }
    }
}
