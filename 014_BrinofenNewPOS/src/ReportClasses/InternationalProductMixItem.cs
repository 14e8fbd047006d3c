/*
 * Holds one product-mix entry read from an XML node and writes its figures out as database rows
 * for a chosen service type. The constructor fills the integer fields from child elements. AddItem
 * and AddSummaryItem then send EatIn, TakeOut and DriveThru to the matching Add method, which
 * writes rows through NewPOS.AddRowDB or NewPOS.AddSummaryDB. Amounts stay as raw integers until
 * NewReports.ConvertAmount or ConvertTax turns them into decimals for each row, and each Add
 * method returns true only if it wrote at least one row.
 */
using System;
using System.Xml;
using Brinofen.NewPOS.Utilities;

namespace Brinofen.NewPOS.ReportClasses
{
    class InternationalProductMixItem
    {
        /// <summary>
        /// Prices, counts and amounts are kept exactly as read, and none are scaled until a row is
        /// written.
        /// </summary>
        private int _menuItemCode;
        private int _itemPriceEatIn;
        private int _itemPriceTakeOut;
        private int _itemPriceOther;
        private int _unitsSoldEatIn;
        private int _unitsSoldTakeOut;
        private int _unitsSoldOther;
        private int _unitsPromod;
        private int _unitsWasted;
        private int _unitsEmpMeal;
        private int _unitsMgrMeal;
        private int _keyboardPosition;
        private string _keyShiftCode;
        private int _itemNetPriceEatIn;
        private int _itemNetPriceTakeOut;
        private int _itemNetPriceOther;
        private int _employeeMealAmount;
        private int _employeeMealTax;
        private int _managerMealAmount;
        private int _managerMealTax;
        private int _unitsAtDiscount;
        private int _employeeMealDiscountQuantity;
        private int _employeeMealDiscountAmount;
        private int _employeeMealDiscountTax;
        private int _managerMealDiscountQuantity;
        private int _managerMealDiscountAmount;
        private int _managerMealDiscountTax;

        /// <summary>
        /// The same value serves as the item code and, as text, as the description on sales, promo
        /// and waste rows.
        /// </summary>
        public int MenuItemCode
        {
            get { return _menuItemCode; }
        }

        public InternationalProductMixItem(XmlNode mixItemNode)
        {
            // Each call passes the field by ref, so XmlAccess.GetNodeValue writes the child value
            // straight into it.
            XmlAccess.GetNodeValue(mixItemNode, "pmx_MenuItemCode", ref _menuItemCode);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_ItemPriceEatIn", ref _itemPriceEatIn);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_ItemPriceTakeOut", ref _itemPriceTakeOut);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_ItemPriceOther", ref _itemPriceOther);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_UnitsSoldEatIn", ref _unitsSoldEatIn);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_UnitsSoldTakeOut", ref _unitsSoldTakeOut);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_UnitsSoldOther", ref _unitsSoldOther);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_UnitsPromod", ref _unitsPromod);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_UnitsWasted", ref _unitsWasted);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_UnitsEmpMeal", ref _unitsEmpMeal);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_UnitsMgrMeal", ref _unitsMgrMeal);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_KeyboardPosition", ref _keyboardPosition);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_KeyShiftCode", ref _keyShiftCode);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_ItemNetPriceEatIn", ref _itemNetPriceEatIn);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_ItemNetPriceTakeOut", ref _itemNetPriceTakeOut);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_ItemNetPriceOther", ref _itemNetPriceOther);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_EmployeeMealAmount", ref _employeeMealAmount);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_EmployeeMealTax", ref _employeeMealTax);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_ManagerMealAmount", ref _managerMealAmount);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_ManagerMealTax", ref _managerMealTax);
            XmlAccess.GetNodeValue(mixItemNode, "pmx_UnitsAtDiscount", ref _unitsAtDiscount);

            // The discount figures sit one level deeper, under their own element. SelectSingleNode
            // returns null when that element is absent, and the null is passed on unchanged.
            XmlNode employeeMealDiscountNode = mixItemNode.SelectSingleNode("pmx_EmployeeMealDiscount");
            XmlAccess.GetNodeValue(employeeMealDiscountNode, "Quantity", ref _employeeMealDiscountQuantity);
            XmlAccess.GetNodeValue(employeeMealDiscountNode, "Amount", ref _employeeMealDiscountAmount);
            XmlAccess.GetNodeValue(employeeMealDiscountNode, "Tax", ref _employeeMealDiscountTax);

            XmlNode managerMealDiscountNode = mixItemNode.SelectSingleNode("pmx_ManagerMealDiscount");
            XmlAccess.GetNodeValue(managerMealDiscountNode, "Quantity", ref _managerMealDiscountQuantity);
            XmlAccess.GetNodeValue(managerMealDiscountNode, "Amount", ref _managerMealDiscountAmount);
            XmlAccess.GetNodeValue(managerMealDiscountNode, "Tax", ref _managerMealDiscountTax);
        }

        /// <summary>
        /// Only TakeOut, EatIn and DriveThru write anything, and DriveThru uses the Other prices
        /// and counts. PickUp, Delivery, Product and NonProduct match no case and return false, so
        /// Delivery writes nothing even when the item has sold units.
        /// </summary>
        public bool AddItem(int registerId, DateTime polldate, long transactionId, ServiceType serviceType)
        {
            bool returnValue = false;

            switch (serviceType)
            {
                case ServiceType.TakeOut:
                    return AddTakeOut(registerId, polldate, transactionId);
                case ServiceType.EatIn:
                    return AddEatIn(registerId, polldate, transactionId);
                case ServiceType.DriveThru:
                    return AddOther(registerId, polldate, transactionId);
            }

            return returnValue;
        }

        /// <summary>
        /// Writes one Item row when eat-in units are non-zero. The amount comes from
        /// ConvertAmount(price, units) and the tax from ConvertTax(gross price, net price, units);
        /// zero units writes nothing and returns false.
        /// </summary>
        public bool AddEatIn(int registerId, DateTime pollDate, long transactionId)
        {
            bool returnValue = false;

            // Zero is the only count that is skipped, so a negative unit count still writes a row.
            if (this._unitsSoldEatIn != 0)
            {
                decimal taxAmount = NewReports.ConvertTax(this._itemPriceEatIn, this._itemNetPriceEatIn, this._unitsSoldEatIn);
                // The sales row's description is the menu item code as text, so code 1234 gives
                // "1234".
                NewPOS.AddRowDB(RecordType.Item, String.Empty, registerId, 0, pollDate, this._unitsSoldEatIn, NewReports.ConvertAmount(this._itemPriceEatIn, this._unitsSoldEatIn), taxAmount, this._menuItemCode, this._menuItemCode.ToString(), transactionId);
                returnValue = true;
            }

            return returnValue;
        }

        /// <summary>
        /// Besides the take-out sales row, this is the only path that writes promo, waste, meal and
        /// meal-discount rows, so calling AddItem with EatIn or DriveThru never records them for
        /// the item.
        /// </summary>
        public bool AddTakeOut(int registerId, DateTime pollDate, long transactionId)
        {
            bool returnValue = false;

            if (this._unitsSoldTakeOut != 0)
            {
                decimal taxAmount = NewReports.ConvertTax(this._itemPriceTakeOut, this._itemNetPriceTakeOut, this._unitsSoldTakeOut);
                NewPOS.AddRowDB(RecordType.Item, String.Empty, registerId, 0, pollDate, this._unitsSoldTakeOut, NewReports.ConvertAmount(this._itemPriceTakeOut, this._unitsSoldTakeOut), taxAmount, this._menuItemCode, this._menuItemCode.ToString(), transactionId);
                returnValue = true;
            }
            // Each block below is checked on its own, so one item can produce several rows, and
            // any row written makes the result true.
            if (this._unitsPromod != 0)
            {
                returnValue = true;
                NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Promo, registerId, 0, pollDate, this._unitsPromod, 0.00m, 0.00m, this._menuItemCode, this._menuItemCode.ToString(), transactionId);
            }
            if (this._unitsWasted != 0)
            {
                returnValue = true;
                NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Waste, registerId, 0, pollDate, this._unitsWasted, 0.00m, 0.00m, this._menuItemCode, this._menuItemCode.ToString(), transactionId);
            }
            // Written when either the units or the amount is non-zero. Units of 0 with an amount
            // of 250 still give a row of quantity 0, with its amount and tax converted using that
            // 0 unit count.
            if (this._unitsEmpMeal != 0 || this._employeeMealAmount != 0)
            {
                returnValue = true;
                // Both the amount and the tax are converted with the meal unit count, the same way
                // sales amounts use units sold.
                NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Discount, registerId, 0, pollDate, this._unitsEmpMeal, NewReports.ConvertAmount(this._employeeMealAmount, this._unitsEmpMeal), NewReports.ConvertAmount(this._employeeMealTax, this._unitsEmpMeal), this._menuItemCode, "EMPLOYEE MEAL", transactionId);
            }
            if (this._unitsMgrMeal != 0 || this._managerMealAmount != 0)
            {
                returnValue = true;
                NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Discount, registerId, 0, pollDate, this._unitsMgrMeal, NewReports.ConvertAmount(this._managerMealAmount, this._unitsMgrMeal), NewReports.ConvertAmount(this._managerMealTax, this._unitsMgrMeal), this._menuItemCode, "MANAGER MEAL", transactionId);
            }
            // Discount rows depend on the quantity alone and carry 0 tax; the discount tax is
            // written as a separate row below.
            if (this._employeeMealDiscountQuantity != 0)
            {
                returnValue = true;
                NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Discount, registerId, 0, pollDate, this._employeeMealDiscountQuantity, NewReports.ConvertAmount(this._employeeMealDiscountAmount, this._employeeMealDiscountQuantity), 0.0m, this._menuItemCode, "EMPLOYEE MEAL DISCOUNT", transactionId);
            }
            if (this._managerMealDiscountQuantity != 0)
            {
                returnValue = true;
                NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Discount, registerId, 0, pollDate, this._managerMealDiscountQuantity, NewReports.ConvertAmount(this._managerMealDiscountAmount, this._managerMealDiscountQuantity), 0.0m, this._menuItemCode, "MANAGER MEAL DISCOUNT", transactionId);
            }
            // Depends on the tax figure alone. The row reuses the discount quantity, puts the
            // converted tax in the amount column and 0 in the tax column, so a tax of 30 with a
            // quantity of 0 still writes a quantity-0 row.
            if (this._employeeMealDiscountTax != 0)
            {
                returnValue = true;
                NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Discount, registerId, 0, pollDate, this._employeeMealDiscountQuantity, NewReports.ConvertAmount(this._employeeMealDiscountTax, this._employeeMealDiscountQuantity), 0.0m, this._menuItemCode, "EMPLOYEE MEAL DISCOUNT TAX", transactionId);
            }
            if (this._managerMealDiscountTax != 0)
            {
                returnValue = true;
                NewPOS.AddRowDB(RecordType.Financial, RecordSubType.Discount, registerId, 0, pollDate, this._managerMealDiscountQuantity, NewReports.ConvertAmount(this._managerMealDiscountTax, this._managerMealDiscountQuantity), 0.0m, this._menuItemCode, "MANAGER MEAL DISCOUNT TAX", transactionId);
            }

            return returnValue;
        }

        /// <summary>
        /// Reached from AddItem for DriveThru, this works like AddEatIn but uses the Other price,
        /// net price and unit count.
        /// </summary>
        public bool AddOther(int registerId, DateTime pollDate, long transactionId)
        {
            bool returnValue = false;

            if (this._unitsSoldOther != 0)
            {
                decimal taxAmount = NewReports.ConvertTax(
                    this._itemPriceOther, this._itemNetPriceOther, this._unitsSoldOther);
                NewPOS.AddRowDB(RecordType.Item, String.Empty, registerId, 0, pollDate, this._unitsSoldOther,
                    NewReports.ConvertAmount(this._itemPriceOther, this._unitsSoldOther), taxAmount,
                    this._menuItemCode, this._menuItemCode.ToString(), transactionId);
                returnValue = true;
            }

            return returnValue;
        }

        /// <summary>
        /// Sends each service type where AddItem does, but each path also records the report time
        /// and business day through AddSummaryDB. Service types with no case return false without
        /// writing.
        /// </summary>
        public bool AddSummaryItem(DateTime reportTime, int registerId, DateTime polldate, long transactionId, DateTime businessDay, ServiceType serviceType)
        {
            bool returnValue = false;

            switch (serviceType)
            {
                case ServiceType.TakeOut:
                    return AddSummaryTakeOut(reportTime, registerId, polldate, transactionId, businessDay);
                case ServiceType.EatIn:
                    return AddSummaryEatIn(reportTime, registerId, polldate, transactionId, businessDay);
                case ServiceType.DriveThru:
                    return AddSummaryOther(reportTime, registerId, polldate, transactionId, businessDay);
            }

            return returnValue;
        }

        /// <summary>
        /// Summary counterpart of AddEatIn: writes one Item summary row when eat-in units are
        /// non-zero, with the same amount and tax calculation.
        /// </summary>
        public bool AddSummaryEatIn(DateTime reportTime, int registerId, DateTime pollDate, long transactionId, DateTime businessDay)
        {
            bool returnValue = false;

            if (this._unitsSoldEatIn != 0)
            {
                decimal taxAmount = NewReports.ConvertTax(this._itemPriceEatIn, this._itemNetPriceEatIn, this._unitsSoldEatIn);
                NewPOS.AddSummaryDB(SummaryRecordType.Item, String.Empty, reportTime, registerId, 0, pollDate, 
                    this._unitsSoldEatIn, NewReports.ConvertAmount(this._itemPriceEatIn, this._unitsSoldEatIn), 
                    taxAmount, this._menuItemCode, this._menuItemCode.ToString(), transactionId, businessDay);
                returnValue = true;
            }

            return returnValue;
        }

        /// <summary>
        /// Writes the same kinds of rows as AddTakeOut, but with different record types: promo as
        /// Control, and waste and meals as Product with their own subtypes. Meal and discount
        /// amounts are converted with 1 rather than the unit count. Each discount row carries its
        /// own converted tax, so no separate tax rows are written.
        /// </summary>
        public bool AddSummaryTakeOut(DateTime reportTime, int registerId, DateTime pollDate, long transactionId, DateTime businessDay)
        {
            bool returnValue = false;

            if (this._unitsSoldTakeOut != 0)
            {
                decimal taxAmount = NewReports.ConvertTax(this._itemPriceTakeOut, this._itemNetPriceTakeOut, this._unitsSoldTakeOut);
                NewPOS.AddSummaryDB(SummaryRecordType.Item, String.Empty, reportTime, registerId, 0, pollDate, 
                    this._unitsSoldTakeOut, NewReports.ConvertAmount(this._itemPriceTakeOut, this._unitsSoldTakeOut), 
                    taxAmount, this._menuItemCode, this._menuItemCode.ToString(), transactionId, businessDay);
                returnValue = true;
            }
            // Promo and waste rows carry only the unit count, with zero amount and zero tax.
            if (this._unitsPromod != 0)
            {
                returnValue = true;
                NewPOS.AddSummaryDB(SummaryRecordType.Control, RecordSubType.Promo, reportTime, registerId, 0, pollDate, 
                    this._unitsPromod, 0.00m, 0.00m, this._menuItemCode, this._menuItemCode.ToString(), transactionId, businessDay);
            }
            if (this._unitsWasted != 0)
            {
                returnValue = true;
                NewPOS.AddSummaryDB(SummaryRecordType.Product, RecordSubType.Waste, reportTime, registerId, 0, pollDate, 
                    this._unitsWasted, 0.00m, 0.00m, this._menuItemCode, this._menuItemCode.ToString(), transactionId, businessDay);
            }
            if (this._unitsEmpMeal != 0 || this._employeeMealAmount != 0)
            {
                returnValue = true;
                // Passes 1 as the conversion count instead of the unit count that AddTakeOut uses,
                // while the row's quantity is still the meal units.
                NewPOS.AddSummaryDB(SummaryRecordType.Product, ProductSubType.EmployeeMeal, reportTime, registerId, 0, pollDate,
                    this._unitsEmpMeal, NewReports.ConvertAmount(this._employeeMealAmount, 1), NewReports.ConvertAmount(this._employeeMealTax, 1), this._menuItemCode, "EMPLOYEE MEAL", transactionId, businessDay);
            }
            if (this._unitsMgrMeal != 0 || this._managerMealAmount != 0)
            {
                returnValue = true;
                NewPOS.AddSummaryDB(SummaryRecordType.Product, ProductSubType.ManagerMeal, reportTime, registerId, 0, pollDate,
                    this._unitsMgrMeal, NewReports.ConvertAmount(this._managerMealAmount, 1), NewReports.ConvertAmount(this._managerMealTax, 1), this._menuItemCode, "MANAGER MEAL", transactionId, businessDay);
            }
            // Unlike AddTakeOut, a discount row is also written when only the amount is non-zero,
            // so a quantity of 0 with an amount of 120 gives a quantity-0 row with that amount.
            if (this._employeeMealDiscountQuantity != 0 || this._employeeMealDiscountAmount != 0)
            {
                returnValue = true;
                NewPOS.AddSummaryDB(SummaryRecordType.Product, ProductSubType.EmployeeMealDiscount, reportTime, registerId, 0, pollDate,
                    this._employeeMealDiscountQuantity, NewReports.ConvertAmount(this._employeeMealDiscountAmount, 1), NewReports.ConvertAmount(this._employeeMealDiscountTax, 1), this._menuItemCode, "EMPLOYEE MEAL DISCOUNT", transactionId, businessDay);
            }
            if (this._managerMealDiscountQuantity != 0 || this._managerMealDiscountAmount != 0)
            {
                returnValue = true;
                NewPOS.AddSummaryDB(SummaryRecordType.Product, ProductSubType.ManagerMealDiscount, reportTime, registerId, 0, pollDate,
                    this._managerMealDiscountQuantity, NewReports.ConvertAmount(this._managerMealDiscountAmount, 1), NewReports.ConvertAmount(this._managerMealDiscountTax, 1), this._menuItemCode, "MANAGER MEAL DISCOUNT", transactionId, businessDay);
            }

            return returnValue;
        }

        /// <summary>
        /// Summary counterpart of AddOther, reached for DriveThru: writes one Item summary row from
        /// the Other figures when their unit count is non-zero.
        /// </summary>
        public bool AddSummaryOther(DateTime reportTime, int registerId, DateTime pollDate, long transactionId, DateTime businessDay)
        {
            bool returnValue = false;

            if (this._unitsSoldOther != 0)
            {
                decimal taxAmount = NewReports.ConvertTax(this._itemPriceOther, this._itemNetPriceOther, this._unitsSoldOther);
                NewPOS.AddSummaryDB(SummaryRecordType.Item, String.Empty, reportTime, registerId, 0, pollDate, 
                    this._unitsSoldOther, NewReports.ConvertAmount(this._itemPriceOther, this._unitsSoldOther), taxAmount, 
                    this._menuItemCode, this._menuItemCode.ToString(), transactionId, businessDay);
                returnValue = true;
            }

            return returnValue;
        }
    }
}
