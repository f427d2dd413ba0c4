/*
 * Declares a handler taking a work order number and two sequence numbers.
 */
namespace ZALDETIA.TrackingShared
{
	public delegate void Rework(string workOrderNumber, int sequenceNumber, int partSequenceNumber);
}
