/*
 * Supplies fixed strings naming the employee and manager meal product subtypes and their matching
 * discount subtypes; each getter returns its own property name as text.
 */
namespace Brinofen.NewPOS
{
    internal class ProductSubType
    {
        public static string EmployeeMeal
        {
            get{ return "EmployeeMeal"; }
        }

        public static string ManagerMeal
        {
            get { return "ManagerMeal"; }
        }

        public static string EmployeeMealDiscount
        {
            get { return "EmployeeMealDiscount"; }
        }

        public static string ManagerMealDiscount
        {
            get { return "ManagerMealDiscount"; }
        }
    }
}
