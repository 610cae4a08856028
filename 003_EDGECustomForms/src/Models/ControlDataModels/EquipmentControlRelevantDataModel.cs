namespace EDGE.CustomForms.Models.ControlDataModels
{
    public class EquipmentControlRelevantDataModel
    {
        /// <summary>
        /// The state of a purge parameter measurement.
        /// </summary>
        public enum ParameterMeasurementData
        {
            NOT_TAKEN
        }
    }
}
