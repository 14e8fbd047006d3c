namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// All values that can be stored in Time_And_Attendance_Record_Sub_Type_UC, when Record_Type is the T record.
	/// </summary>
	public class TimePunchRecordSubTypeConst
	{
		/// <summary>
		/// Time and Attendence Subtype: Clock In
		/// </summary>
		public const string ClockIn = "S";

		/// <summary>
		/// Time and Attendence Subtype: Clock Out
		/// </summary>
		public const string ClockOut = "E";

		/// <summary>
		/// Time and Attendence Subtype: Break In
		/// </summary>
		public const string BreakIn = "B";

		/// <summary>
		/// Time and Attendence Subtype: Break Out
		/// </summary>
		public const string BreakOut = "K";

        /// <summary>
        /// Time and Attendence Subtype: Meal In
        /// </summary>
        public const string MealIn = "ME";

        /// <summary>
        /// Time and Attendence Subtype: Meal Out
        /// </summary>
        public const string MealOut = "MS";

		/// <summary>
		/// Time and Attendence Subtype: EmployeeAdded
		/// </summary>
		public const string NewEmployee = "N";

		/// <summary>
		/// Time and Attendence Subtype: Change Employee Name
		/// </summary>
		public const string UpdateEmployeeName = "U";

		/// <summary>
		/// Time and Attendence: Terminate Employee
		/// </summary>
		public const string TerminateEmployee = "T";

        /// <summary>
        /// Time and Attendence: Tips
        /// </summary>
        public const string Tips = "P";

		/// <summary>
		/// Time and Attendence: Job Transfer
		/// </summary>
		public const string JobTransfer = "JT";
	}
}
