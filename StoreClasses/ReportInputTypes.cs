/*
 * Lists report input kinds; NoInputNeeded, the tenth value, defaults to 9.
 */
using System;
using System.Data.Entity;
using CorpPOCO;
using DBClasses;

namespace StoreClasses
{
    public enum ReportInputTypes {Department, Category, Vendor, Boolean, Date, DateRange, String, IntNumber, DecimalNumber, NoInputNeeded}
}
