/*
 * Revit failure processor that lets a transaction commit where it can. For error-level failures,
 * it gives duplicate-value failures their default resolution and tries to delete the failing
 * elements for every other error. Each of those other errors is recorded, with its failing
 * elements, in the shared RevitTCPServerPlugin.errorMessages list. For lower severities it deletes
 * every warning. The return value tells Revit whether to commit or to fall back to default
 * handling.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using RevitObjects;

namespace RevitTCPServerPlugin
{
    public class SkipElementsFailuresProcessor: IFailuresProcessor
    {
        /// <summary>
        /// Only logs the document path; a null document or path ends the call with nothing logged.
        /// </summary>
        public void Dismiss(Document document)
        {
            if (document == null || document.PathName == null)
                return;

            RevitTCPServerPlugin.Log("Executing SkipElementsFailuresProcessor, doc: " + document.PathName);
        }

        public FailureProcessingResult ProcessFailures(FailuresAccessor failuresAccessor)
        {
            RevitTCPServerPlugin.Log(failuresAccessor);
            Document revitDocument = failuresAccessor.GetDocument();
            String transactionName = failuresAccessor.GetTransactionName();
            FailureSeverity fsev = failuresAccessor.GetSeverity();
            bool hasUnresolvedCritical = false;
            
            // When the overall severity is Error or DocumentCorruption, only Error-severity
            // messages are fetched, so any warnings in the same set are left untouched here.
            if (fsev == FailureSeverity.Error || fsev == FailureSeverity.DocumentCorruption)
            {
                //gather errors
                IList<FailureMessageAccessor> failures = failuresAccessor.GetFailureMessages(FailureSeverity.Error);

                if (failures.Count > 0)
                {
                    // The shared list is replaced rather than appended to whenever errors are
                    // found, so it holds only the latest such call's errors; calls without errors
                    // leave the previous list in place.
                    RevitTCPServerPlugin.errorMessages = new List<ErrorMessage>();

                    foreach (FailureMessageAccessor failure in failures)
                    {
                        FailureDefinitionId failureId = failure.GetFailureDefinitionId();
                        // Duplicate-value failures are never recorded in errorMessages and never
                        // mark the set unresolved, even when their resolution is not permitted.
                        if (failureId.Guid.Equals(BuiltInFailures.GeneralFailures.DuplicateValue.Guid))
                        {
                            if (failure.HasResolutions() && failuresAccessor.IsFailureResolutionPermitted(failure))
                                failuresAccessor.ResolveFailure(failure);
                        }
                        else
                        {
                            // Check if current failure has resolution
                            if (failure.HasResolutions())
                            {
                                // Check if current failure resolution is permitted
                                if (failuresAccessor.IsFailureResolutionPermitted(failure))
                                {
                                    try
                                    {
                                        // Chooses deleting the failing elements as the resolution;
                                        // if this or the resolve call throws, the failure counts
                                        // as unresolved.
                                        failure.SetCurrentResolutionType(FailureResolutionType.DeleteElements);
                                        failuresAccessor.ResolveFailure(failure);
                                    }
                                    catch (Exception e)
                                    {
                                        RevitTCPServerPlugin.Log("Error when using SkipElementsFailuresProcessor" , e);
                                        hasUnresolvedCritical = true;                           
                                    }

                                }
                                else
                                {
                                    // Automatic resolution is not permitted for current failure
                                    hasUnresolvedCritical = true;
                                }
                            }
                            else
                            {
                                // Current failure does not have resolution
                                hasUnresolvedCritical = true;
                            }

                            // Every non-duplicate error is recorded whether or not it was
                            // resolved, with its description text and the id and name of each
                            // failing element.
                            ErrorMessage errorMessage = new ErrorMessage(failure.GetDescriptionText());
                            List<ErrorElement> elements = new List<ErrorElement>();

                            foreach (ElementId elementId in failure.GetFailingElementIds())
                            {
                                Element element = RevitTCPServerPlugin.GetElement(revitDocument, elementId);
                                // Missing elements and element types are left out of the report.
                                if (element == null || element is ElementType)
                                    continue;
                                ErrorElement errorElement = new ErrorElement(elementId.IntegerValue.ToString(), element.Name);
                                elements.Add(errorElement);
                            }

                            if (elements.Count > 0)
                            {
                                errorMessage.elements = new ErrorElement[elements.Count];
                                errorMessage.elements = elements.ToArray();
                            }
                            RevitTCPServerPlugin.errorMessages.Add(errorMessage);                            
                        }
                        
                    }

                }

                // Unresolved failures (if any) are left to the default failure handling
                if (hasUnresolvedCritical)
                {
                    return FailureProcessingResult.Continue;
                }
                // No error was marked unresolved, so Revit is told to commit.
                return FailureProcessingResult.ProceedWithCommit;
            }
            else
            {
                //resolve warnings
                IList<FailureMessageAccessor> failureMessages = failuresAccessor.GetFailureMessages();
                // A warning-level call with no messages returns Continue and leaves handling to
                // Revit.
                if (failureMessages.Count == 0)
                    return FailureProcessingResult.Continue;

                foreach (FailureMessageAccessor failureMessageAccessor in failureMessages)
                {

                    RevitTCPServerPlugin.Log(failuresAccessor);
                    // Each warning is deleted without being recorded, and the transaction then
                    // proceeds to commit.
                    failuresAccessor.DeleteWarning(failureMessageAccessor);

                }
                return FailureProcessingResult.ProceedWithCommit;
            }
            
            
        }

    }
}
