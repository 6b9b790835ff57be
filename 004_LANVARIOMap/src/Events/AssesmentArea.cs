/*
 * Declares the handler delegate for adding to an assessment area, taking
 * AddToAssesmentAreaEventArgs.
 */
namespace LANVARIO.Map.Events
{
    public delegate void AddToAssesmentAreaHandler(object sender, AddToAssesmentAreaEventArgs e);
}
