using System;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

using System.Collections.Generic;
using System.Linq;
 
using WeltaRia.WebCommon;

using Ionic.Zip;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using System.Security;
using MindFusion.Scheduling;

namespace ZALDETIA.RemoteDataAccess
{
   public partial class RemoteDataAccess : IRemoteDataAccess, ZALDETIA.IDataAccess.IPKTestDataAccess, ZALDETIA.IDataAccess.IResourceSchedulingDataAccess
   {
        #region TouchTimes
        /// <summary>
      /// Update the touch time with the provided ID.
      /// </summary>
      /// <param name="id">The touch time ID.</param>
      /// <param name="time">The touch time.</param>
      /// <param name="licenseID">The license ID to use.</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes UpdateTouchTime(ref int id, int time, int licenseID)
      {
         ReturnCodes rc = UpdateTouchTimeP(ref id, time, licenseID);
         
         // Only a server timeout leads to a new login and a retry. Any other code, success
         // included, is returned as it is. The retry happens at most once, so a second timeout
         // reaches the caller.
         if (rc == ReturnCodes.NetworkProblems)
         {
            // If the login fails, the caller gets the login's return code, not NetworkProblems.
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               // id is passed by ref, so the retry sends whatever value the first attempt left in
               // it.
               rc = UpdateTouchTimeP(ref id, time, licenseID);
            }
         }
         return rc;
      }

      /// <summary>
      /// This method makes a single call with no retry. The public wrapper above adds the
      /// login-and-retry step. Every private method ending in P below follows the same split.
      /// </summary>
      private ReturnCodes UpdateTouchTimeP(ref int ID, int Time, int licenseID)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         // If GetSecureServices fails, rc already holds its failure code and the service is not
         // called.
         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            rc = secureSvc.UpdateTouchTime(ref ID, Time, licenseID);
         }
         return rc;
      }
      /// <summary>
      /// Delete the given touch time
      /// </summary>
      /// <param name="eContext">The context of the touch time</param>
      /// <param name="ID">ID of the touch time to delete.</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes DeleteTouchTime(CommonLibrary.TouchTimesContext eContext, int ID)
      {
         // The timeout handling here is the same as in UpdateTouchTime: log in again, and retry
         // once only if that login succeeds.
         ReturnCodes rc = DeleteTouchTimeP(eContext, ID);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = DeleteTouchTimeP(eContext, ID);
            }
         }
         return rc;
      }

      private ReturnCodes DeleteTouchTimeP(CommonLibrary.TouchTimesContext eContext, int id)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            // The context enum is sent to the service as its integer value. Renumbering
            // TouchTimesContext would therefore change what the service receives.
            rc = secureSvc.DeleteTouchTime((int)eContext, id);
         }
         return rc;
      }
      /// <summary>
      /// Gets the information about the given touch time.
      /// </summary>
      /// <param name="ID">The id used to identify the time with.</param>
      /// <param name="eContext">The context of the touch time</param>
      /// <param name="data">This holds the info about the requested touch time.</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes GetTouchTimeData(int ID, CommonLibrary.TouchTimesContext eContext, ref CommonLibrary.TouchTimeData data)
      {
         // On any failure data is left as the caller passed it. It is only replaced once a call
         // succeeds.
         ReturnCodes rc = GetTouchTimeDataP(ID, eContext, ref data);
         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = GetTouchTimeDataP(ID, eContext, ref data);
            }
         }
         return rc;
      }
      private ReturnCodes GetTouchTimeDataP(int ID, CommonLibrary.TouchTimesContext eContext, ref CommonLibrary.TouchTimeData data)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            string serialization = String.Empty;
            rc = secureSvc.GetTouchTimeData(ID, (int)eContext, ref serialization);
            if (rc == ReturnCodes.Success)
            {
               // A new object is created before loading, so a successful call never merges into
               // the caller's previous instance.
               data = new CommonLibrary.TouchTimeData();
               // The service returns the data compressed, so it has to go through DecompressData
               // before LoadSerialization can read it.
               data.LoadSerialization(DecompressData(serialization));
            }
         }
         return rc;
      }

      /// <summary>
      /// Gets the information about all available touch times.
      /// </summary>
      /// <param name="eContext">The type of touch times to get.</param>
      /// <param name="licenseID">The license ID to use.</param>
      /// <param name="alData">This holds the info about the requested touch times.</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes GetAllTouchTimeData(CommonLibrary.TouchTimesContext eContext, int licenseID, ref CommonLibrary.TouchTimeDataList alData)
      {
         // alData keeps the caller's value unless one of the attempts succeeds.
         ReturnCodes rc = GetAllTouchTimeDataP(eContext, licenseID, ref alData);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = GetAllTouchTimeDataP(eContext, licenseID, ref alData);
            }
         }
         return rc;
      }      
      private ReturnCodes GetAllTouchTimeDataP(CommonLibrary.TouchTimesContext eContext, int licenseID, ref CommonLibrary.TouchTimeDataList alData)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            string serialization = String.Empty;
            rc = secureSvc.GetAllTouchTimeData((int)eContext, licenseID, ref serialization);
            if (rc == ReturnCodes.Success)
            {
               // The list is replaced only on Success. After a failure the caller still holds its
               // old list, which may be null.
               alData = new CommonLibrary.TouchTimeDataList();
               alData.LoadSerialization(DecompressData(serialization));
            }
         }
         return rc;
      }
      /// <summary>
      /// Update the information for a given touch time.
      /// If the touch time has an ID less than or equal to 0, then it will be added to the DB.
      /// This function will correct the ID if it is the case.
      /// If the touch time already exists, then the touchtime info will be updated in the DB.
      /// </summary>
      /// <param name="eContext">The context of the touch time</param>
      /// <param name="id">The touch time ID</param>
      /// <param name="code">The touch time code</param>
      /// <param name="name">The touch time name</param>
      /// <param name="description">The touch time description</param>
      /// <param name="licenseID">The license ID to use</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes UpdateTouchTimeData(CommonLibrary.TouchTimesContext eContext, ref int id, string code, string name, string description, int licenseID)
      {
         // If id is 0 or less on entry, the service adds a new touch time and can write the new ID
         // back through this ref.
         ReturnCodes rc = UpdateTouchTimeDataP(eContext, ref id, code, name, description, licenseID);

         // id is shared between the two attempts. If the first attempt already assigned an ID
         // before timing out, the retry sends that ID rather than the original value.
         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = UpdateTouchTimeDataP(eContext, ref id, code, name, description, licenseID);
            }
         }
         return rc;
      }

      private ReturnCodes UpdateTouchTimeDataP(CommonLibrary.TouchTimesContext eContext, ref int ID, string Code,
                                              string Name, string Description, int licenseID)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            // The context goes to the service as the integer value of the enum.
            rc = secureSvc.UpdateTouchTimeData((int)eContext, ref ID, Code, Name, Description, licenseID);
         }
         return rc;
      }
      /// <summary>
      /// Determines whether or not the given touch time is in use.
      /// </summary>
      /// <param name="eContext">The context of the touch time.</param>
      /// <param name="ID">The id of the touch time.</param>
      /// <param name="inUse">This will be set to true if the touch time is found in any touch time relationships.</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes TouchTimeInUse(CommonLibrary.TouchTimesContext eContext, int ID, ref bool inUse)
      {
         // inUse is only meaningful when Success is returned. On failure it keeps whatever value
         // the caller passed in.
         ReturnCodes rc = TouchTimeInUseP(eContext, ID, ref inUse);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = TouchTimeInUseP(eContext, ID, ref inUse);
            }
         }
         return rc;
      }

      private ReturnCodes TouchTimeInUseP(CommonLibrary.TouchTimesContext eContext, int ID, ref bool inUse)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            rc = secureSvc.TouchTimeInUse((int)eContext, ID, ref inUse);
         }
         return rc;
      }
      /// <summary>
      /// Determines whether the given component / service / problem combo is tied to
      /// a touch time (ie. the component / service / problem exists in a touch time relationship).
      /// </summary>
      /// <param name="componentID">The id of the component.</param>
      /// <param name="serviceID">The id of the service.</param>
      /// <param name="problemID">The id of the problem.</param>
      /// <param name="inUse">This will be set to true if the componet, service and problem are found in a touch time relationship.</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes TouchTimeDataInUse(int componentID, int serviceID, int problemID, ref bool inUse)
      {
         // As with TouchTimeInUse, inUse is only meaningful when Success is returned.
         ReturnCodes rc = TouchTimeDataInUseP(componentID, serviceID, problemID, ref inUse);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = TouchTimeDataInUseP(componentID, serviceID, problemID, ref inUse);
            }
         }
         return rc;
      }

      private ReturnCodes TouchTimeDataInUseP(int ComponentID, int ServiceID, int ProblemID, ref bool inUse)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            rc = secureSvc.TouchTimeDataInUse(ComponentID, ServiceID, ProblemID, ref inUse);
         }
         return rc;
      }
      /// <summary>
      /// Gets the touch times assigned to the related combinations of service requests and components.
      /// Service requests can be matched by component, service, and problem.
      /// </summary>
      /// <param name="ComponentID">The component ID for the component part of the service requests</param>
      /// <param name="ServiceID">The service ID for the service part of the service requests</param>
      /// <param name="ProblemID">The problem ID for the problem part of the service requests</param>
      /// <param name="TouchTimeID">The touch time ID for the touch time to find in the relationship</param>
      /// <param name="alRelationships">List of TouchTimeRelationship values holding all the found relationships that match the search criteria.</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes GetTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID,
         int TouchTimeID, ref CommonLibrary.TouchTimeRelationshipList alRelationships)
      {
         // alRelationships is replaced only when an attempt succeeds.
         ReturnCodes rc = GetTouchTimeRelationshipsP(ComponentID, ServiceID, ProblemID, TouchTimeID, ref alRelationships);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = GetTouchTimeRelationshipsP(ComponentID, ServiceID, ProblemID, TouchTimeID, ref alRelationships);
            }
         }
         return rc;
      }


      private ReturnCodes GetTouchTimeRelationshipsP(int ComponentID, int ServiceID, int ProblemID,
               int TouchTimeID, ref CommonLibrary.TouchTimeRelationshipList alRelationships)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            string serialization = String.Empty;
            rc = secureSvc.GetTouchTimeRelationships(ComponentID, ServiceID, ProblemID, TouchTimeID, ref serialization);

            if (rc == ReturnCodes.Success)
            {
               // A new list is built on success, so the caller's earlier list object is never
               // modified.
               alRelationships = new CommonLibrary.TouchTimeRelationshipList();
               alRelationships.LoadSerialization(DecompressData(serialization));
            }
         }
         return rc;
      }
      /// <summary>
      /// Update a given touch time relationship. If the relationship already exists, then it will be
      /// updated with the new touch time ID.
      /// </summary>
      /// <param name="componentID">Component ID</param>
      /// <param name="serviceID">Service ID</param>
      /// <param name="problemID">Problem ID</param>
      /// <param name="touchTimeID">Touch time ID</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes UpdateTouchTimeRelationship(int componentID, int serviceID,
                                                int problemID, int touchTimeID)
      {
         // Only a server timeout leads to a new login and a single retry of the update.
         ReturnCodes rc = UpdateTouchTimeRelationshipP(componentID, serviceID, problemID, touchTimeID);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = UpdateTouchTimeRelationshipP(componentID, serviceID, problemID, touchTimeID);
            }
         }
         return rc;
      }

      private ReturnCodes UpdateTouchTimeRelationshipP(int ComponentID, int ServiceID, int ProblemID,
                                                int TouchTimeID)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            // The service result is cast to ReturnCodes, so any value it returns is passed on
            // without range checking.
            rc = (ReturnCodes)secureSvc.UpdateTouchTimeRelationship(ComponentID, ServiceID, ProblemID, TouchTimeID);
         }
         return rc;
      }

      /// <summary>
      /// Delete the given touch time relationship
      /// </summary>
      /// <param name="ComponentID">Component ID</param>
      /// <param name="ServiceID">Service ID</param>
      /// <param name="ProblemID">Problem ID</param>
      /// <param name="TouchTimeID">Touch time ID</param>      
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes DeleteTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
      {
         // Only a server timeout leads to a new login and a single retry of the delete.
         ReturnCodes rc = DeleteTouchTimeRelationshipsP(ComponentID, ServiceID, ProblemID, TouchTimeID);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = DeleteTouchTimeRelationshipsP(ComponentID, ServiceID, ProblemID, TouchTimeID);
            }
         }
         return rc;
      }

      private ReturnCodes DeleteTouchTimeRelationshipsP(int componentID, int serviceID, int problemID,
                                                int touchTimeID)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            rc = secureSvc.DeleteTouchTimeRelationships(componentID, serviceID, problemID, touchTimeID);
         }
         return rc;
      }
      /// <summary>
      /// Get the information about the touch time pricing for a given crew size and rate type
      /// </summary>
      /// <param name="CrewSize">The number of people you normally work together with.
      /// If CrewSize is set to NULL, then all crew sizes will be returned.</param>
      /// <param name="RateType">Whether this is shop labor rate or mobile labor rate.
      /// If RateType is set to NULL, then all rates will be returned.</param>
      /// <param name="licenseID">License ID</param>
      /// <param name="alPricing">The data on the pricing</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes GetTouchTimePricing(int? CrewSize, int? RateType, int licenseID,
                                                       ref CommonLibrary.TouchTimePricingList alPricing)
      {
         // A null CrewSize or RateType is passed straight through to the service as null.
         ReturnCodes rc = GetTouchTimePricingP(CrewSize, RateType, licenseID, ref alPricing);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = GetTouchTimePricingP(CrewSize, RateType, licenseID, ref alPricing);
            }
         }
         return rc;
      }

      private ReturnCodes GetTouchTimePricingP(int? CrewSize, int? RateType, int licenseID,
         ref CommonLibrary.TouchTimePricingList alPricing)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            string serialization = String.Empty;
            rc = secureSvc.GetTouchTimePricing(CrewSize, RateType, licenseID, ref serialization);
            if (rc == ReturnCodes.Success)
            {
               // The list is replaced only on Success. On failure the caller's list is left
               // untouched.
               alPricing = new CommonLibrary.TouchTimePricingList();
               alPricing.LoadSerialization(DecompressData(serialization));
            }
         }
         return rc;
      }
      /// <summary>
      /// Update the touch time pricing, or add it if it does not exist.
      /// </summary>
      /// <param name="tTPricing">Touch time pricing</param>
      /// <param name="licenseID">License ID</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes UpdateTouchTimePricing(CommonLibrary.TouchTimePricing tTPricing, int licenseID)
      {
         // Only a server timeout leads to a new login and a single retry.
         ReturnCodes rc = UpdateTouchTimePricingP(tTPricing, licenseID);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = UpdateTouchTimePricingP(tTPricing, licenseID);
            }
         }
         return rc;
      }

      private ReturnCodes UpdateTouchTimePricingP(CommonLibrary.TouchTimePricing TTPricing, int licenseID)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            // The pricing is compressed for the secure service at the version number returned by
            // GetSecureServices. GetSerialization is called on TTPricing directly, so a null
            // argument throws here.
            rc = secureSvc.UpdateTouchTimePricing(CompressData(TTPricing.GetSerialization(), ServiceType.SecureService, iServiceVerNo), licenseID);
         }
         return rc;
      }

      /// <summary>
      /// Delete the touch time pricing for the given crew size and rate type.
      /// </summary>
      /// <param name="CrewSize">Crew size</param>
      /// <param name="RateType">Rate type</param>
      /// <param name="licenseID">License ID</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes DeleteTouchTimePricing(int? CrewSize, int? RateType, int licenseID)
      {
         // A null crew size or rate type is forwarded unchanged.
         ReturnCodes rc = DeleteTouchTimePricingP(CrewSize, RateType, licenseID);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = DeleteTouchTimePricingP(CrewSize, RateType, licenseID);
            }
         }
         return rc;
      }


      private ReturnCodes DeleteTouchTimePricingP(int? crewSize, int? rateType, int licenseID)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            // The service result is cast to ReturnCodes without any range check.
            rc = (ReturnCodes)secureSvc.DeleteTouchTimePricing(crewSize, rateType, licenseID);
         }
         return rc;
      }


      /// <summary>
      /// Gets all of the touch time relationships. Note, in most cases you probably
      /// want GetTouchTimeRelationships, and not this function.
      /// </summary>
      /// <param name="licenseID">License ID</param>
      /// <param name="alRelationships">All the touch time relationships</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes GetAllTouchTimeRelationships(int licenseID, ref CommonLibrary.TouchTimeRelationshipList alRelationships)
      {
         // alRelationships is replaced only when an attempt succeeds.
         ReturnCodes rc = GetAllTouchTimeRelationshipsP(licenseID, ref alRelationships);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = GetAllTouchTimeRelationshipsP(licenseID, ref alRelationships);
            }
         }
         return rc;
      }

      private ReturnCodes GetAllTouchTimeRelationshipsP(int licenseID, ref CommonLibrary.TouchTimeRelationshipList alRelationships)
      {
         ReturnCodes rc;
         sParadigmPlus.SecureServices secureSvc;
         int? iServiceVerNo;

         if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
         {
            string serialization = String.Empty;
            rc = secureSvc.GetAllTouchTimeRelationships(licenseID, ref serialization);

            if (rc == ReturnCodes.Success)
            {
               // The list is rebuilt on success. After a failure the caller's list is kept.
               alRelationships = new CommonLibrary.TouchTimeRelationshipList();
               alRelationships.LoadSerialization(DecompressData(serialization));
            }
         }
         return rc;
      }
      #endregion

        #region Template
        /// <summary>
        /// Get one specific template.
        /// </summary>
        /// <param name="templateID">Template ID</param>
        /// <param name="oTemplateInfo">Returns the template.</param>
        /// <returns>The ReturnCode from the service</returns>
        public ReturnCodes GetTemplateInfo(int templateID, ref CommonLibrary.TemplateInfo oTemplateInfo)
        {
            // Only a server timeout leads to a new login and a single retry.
            ReturnCodes rc = GetTemplateInfoP(templateID, ref oTemplateInfo);

            if (rc == ReturnCodes.NetworkProblems)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetTemplateInfoP(templateID, ref oTemplateInfo);
                }
            }
            return rc;
        }

        private ReturnCodes GetTemplateInfoP(int templateID, ref CommonLibrary.TemplateInfo oTemplateInfo)
        {
            ReturnCodes rc;
            sParadigmPlus.SecureServices secureSvc;
            int? iServiceVerNo;

            if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
            {
                // Unlike the touch time getters, the caller's object is replaced before the call.
                // Once the service is reached, a failed call therefore leaves an empty
                // TemplateInfo rather than the caller's original one.
                oTemplateInfo = new CommonLibrary.TemplateInfo();
                String serialize = "";
                rc = (ReturnCodes)secureSvc.GetTemplateInfo(templateID, ref serialize);
                if (rc == ReturnCodes.Success)
                {
                    // The template arrives compressed and is only loaded on Success.
                    oTemplateInfo.LoadSerialization(DecompressData(serialize));
                }
            }

            return rc;
        }

        #endregion
        #region Payment

        /// <summary>
        /// Saves the quote payment information.
        /// </summary>
        public ReturnCodes SaveQuotePayment(Guid gQuoteID, CommonLibrary.QuotePayment oPayment, out int iPaymentID)
        {
            // iPaymentID is always assigned, even when the service cannot be reached.
            ReturnCodes rc = SaveQuotePaymentP(gQuoteID, oPayment, out iPaymentID);

            if (rc == ReturnCodes.NetworkProblems)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = SaveQuotePaymentP(gQuoteID, oPayment, out iPaymentID);
                }
            }
            return rc;
        }

        private ReturnCodes SaveQuotePaymentP(Guid gQuoteID, CommonLibrary.QuotePayment oPayment, out int iPaymentID)
        {
            // An out parameter has to be set on every path. 0 is what the caller gets when
            // GetQuoteService fails.
            iPaymentID = 0;
            ReturnCodes rc;
            sQuote.QuoteService QuoteSvc;
            int? iSvcVerNo;

            if (GetQuoteService(out QuoteSvc, out iSvcVerNo, out rc))
            {
                // The payment is compressed for the quote service at the version number returned
                // by GetQuoteService.
                rc = QuoteSvc.SaveQuotePayment(gQuoteID, CompressData(oPayment.GetSerialization(), ServiceType.QuoteService, iSvcVerNo), out iPaymentID);
            }
            return rc;
        }

        /// <summary>
        /// This function takes an aquire a user's associated_to:
        ///  1. If we pass Manufacturer = true (the user is a manufacturer). If we ask this for a manufacturer we obtain all associated users (users from the client associated to the manufacturer) associated to this manufacturer-
        ///     In other words we obtain all users in the same client as our user.
        /// 2. If we pass Manufacturer=false (the user is not manufacturer):
        ///     2.1. If our user is "associated" to some users then this function will return these users.
        ///     2.2 else this function will return manufacturers associated to this client, in other words this will be the case of the legacy users.
        /// </summary>
        /// <param name="UserID">User connecting.</param>
        /// <param name="Manufacturer">
        /// true if the user is regarded as a manufacturer that has to be returned, else false.
        /// </param>
        /// <param name="Users">the users associated to the one passed.</param>
        /// <returns>The ReturnCode from the service</returns>
        public ReturnCodes GetUsersCorrespondingTo(Guid UserID, bool Manufacturer, out UserDataMgtList Users)
        {            
            // This initial value is overwritten straight away by the call below.
            ReturnCodes rc = ReturnCodes.SystemError;
            rc = GetUsersCorrespondingToP(UserID, Manufacturer, out Users);

            if (rc == ReturnCodes.NetworkProblems)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetUsersCorrespondingToP(UserID, Manufacturer, out Users);
                }
            }
            return rc;
        }

        /// <summary>
        /// This function takes an aquire a user's associated_to:
        ///  1. If we pass Manufacturer = true (the user is a manufacturer). If we ask this for a manufacturer we obtain all associated users (users from the client associated to the manufacturer) associated to this manufacturer-
        ///     In other words we obtain all users in the same client as our user.
        /// 2. If we pass Manufacturer=false (the user is not manufacturer):
        ///     2.1. If our user is "associated" to some users then this function will return these users.
        ///     2.2 else this function will return manufacturers associated to this client, in other words this will be the case of the legacy users.
        /// </summary>
        /// <param name="UserID">User connecting.</param>
        /// <param name="Manufacturer">
        /// true if the user is regarded as a manufacturer that has to be returned, else false.
        /// </param>
        /// <param name="Users">the users associated to the one passed.</param>
        /// <returns>The ReturnCode from the service</returns>
       	private ReturnCodes GetUsersCorrespondingToP(Guid UserID, bool Manufacturer, out UserDataMgtList Users)
	    {
            // This value is replaced by the out rc of GetQuoteService.
            ReturnCodes rc = ReturnCodes.SystemError;
            // Users starts as a list that will hold the single request entry. If the service
            // returns nothing, the caller gets back this one-entry list holding the requested user
            // instead of the results.
            Users = new UserDataMgtList();      
		    sQuote.QuoteService QuoteSvc;
            int? iSvcVerNo;

            if (GetQuoteService(out QuoteSvc, out iSvcVerNo, out rc, null))
            {
                UserDataMgt TheUser = new UserDataMgt();
                TheUser.UserID = UserID;
                TheUser.Manufacturer = Manufacturer;
                // The request is sent as a serialized list that holds only the requested user and
                // the Manufacturer flag.
                Users.Add(TheUser);
                string serializedUser;                
                // This call does not return a ReturnCodes value. Success is judged only by whether
                // the result string is empty.
                serializedUser = QuoteSvc.GetUsersAssociatedWith(TheUser.GetSerialization(Users));
                // A null or empty reply leaves rc as set by GetQuoteService and leaves Users as
                // the one-entry request list.
                if (!String.IsNullOrEmpty(serializedUser))
                {
                    // The reply is loaded as a whole new list, replacing the request list.
                    Users = TheUser.LoadSerialization(serializedUser);
                    rc = ReturnCodes.Success;
                }
            }            
            return rc;
	    }

        /// <summary>
        /// Do an Advance Search and return the binary search results.
        /// </summary>
        /// <param name="searchFieldCollection">The search criteria</param>
        /// <param name="userID">The user that is running the search</param>
        /// <param name="searchArchive">Whether to search the archive</param>
        /// <param name="binarySearchResults">Returns the binary search results</param>
        /// <returns>The ReturnCode from the service</returns>
        public ReturnCodes DoAdvanceSearchBinary2(FieldCollection searchFieldCollection, System.Guid userID, 
            bool searchArchive, out byte[] binarySearchResults, QuoteSearchContext searchContext)
        {
            // This initial value is overwritten straight away by the call below.
            ReturnCodes rc = ReturnCodes.SystemError;
            rc = DoAdvanceSearchBinary2P(searchFieldCollection, userID, searchArchive, out binarySearchResults, searchContext);

            if (rc == ReturnCodes.NetworkProblems)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = DoAdvanceSearchBinary2P(searchFieldCollection, userID, searchArchive, out binarySearchResults, searchContext);
                }
            }

            return rc;
        }

        /// <summary>
        /// Do an Advance Search and return the binary search results.
        /// </summary>
        /// <param name="searchFieldCollection">The search criteria</param>
        /// <param name="userID">The user that is running the search</param>
        /// <param name="searchArchive">Whether to search the archive</param>
        /// <param name="binarySearchResults">Returns the binary search results</param>
        /// <returns>The ReturnCode from the service</returns>
        public ReturnCodes DoAdvanceSearchBinary2P(FieldCollection searchFieldCollection, System.Guid userID, 
            bool searchArchive, out byte[] binarySearchResults, QuoteSearchContext searchContext)
        {
            // This value is replaced by the out rc of GetQuoteService.
            ReturnCodes rc = ReturnCodes.SystemError;
            // An empty array, not null, is returned when the quote service cannot be obtained.
            binarySearchResults = new byte[0];
            sQuote.QuoteService QuoteSvc;
            int? iSvcVerNo;

            if (GetQuoteService(out QuoteSvc, out iSvcVerNo, out rc, null))
            {
                // This is a lifted comparison on int?. A null version gives false, so an unknown
                // version takes the version 11 path below. For example, 10 goes to the binary path
                // and 11 goes to the params path.
                if(iSvcVerNo < 11)
                {
                    // searchContext is not sent on this older path. Only the field collection, the
                    // user and the archive flag reach the service.
                    byte[] arySearchFccSerialization = searchFieldCollection.GetBinarySerialization();
                    binarySearchResults = QuoteSvc.DoAdvanceSearchBinary2(arySearchFccSerialization, userID, searchArchive);
                    // Success is set whenever the service call returns. The result bytes
                    // themselves are not checked.
                    rc = ReturnCodes.Success;
                }
                else
                {
                    // From service version 11 on, the input parameters are formatted into a serialized
                    // object that can be passed through and deserialized on the server.
                    DoAdvancedSearchInput oInput = new DoAdvancedSearchInput(searchFieldCollection.GetSerialization(), userID, searchArchive, searchContext);

                    binarySearchResults = QuoteSvc.DoAdvanceSearchWithParams(oInput.GetSerialization());
                    rc = ReturnCodes.Success;
                }
                
            }
            return rc;
        }


        /// <summary>
        /// Gets a list of all QuotePayments for a client that 
        /// need to be refunded (have not yet made it into a BatchRefund table).
        /// </summary>
        /// <param name="clientID">The client to get payments to be refunded for.</param>
        /// <param name="quotePayments">This returns the payments to be refunded</param>
        /// <returns>The ReturnCode from the service</returns>
        public ReturnCodes GetQuotePaymentsToRefundForClient(Guid clientID, out CommonLibrary.QuotePaymentList quotePayments)
        {
            // This initial value is overwritten straight away by the call below.
            ReturnCodes rc = ReturnCodes.SystemError;
            rc = GetQuotePaymentsToRefundForClientP(clientID, out quotePayments);

            if (rc == ReturnCodes.NetworkProblems)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetQuotePaymentsToRefundForClientP(clientID, out quotePayments);
                }
            }

            return rc;
        }

        private ReturnCodes GetQuotePaymentsToRefundForClientP(Guid clientID, out CommonLibrary.QuotePaymentList quotePayments)
        {
            ReturnCodes rc = ReturnCodes.SystemError;

            // The list is created before the call, so the caller always gets a list that is never
            // null. It stays empty on failure or when the reply is empty.
            quotePayments = new CommonLibrary.QuotePaymentList();

            sQuote.QuoteService QuoteSvc;
            string serializedQuotePayments = string.Empty;
            int? iSvcVerNo;

            if (GetQuoteService(out QuoteSvc, out iSvcVerNo, out rc, null))
            {
                rc = QuoteSvc.GetQuotePaymentsToRefund(clientID, out serializedQuotePayments);
                // An empty reply with Success is returned as Success with an empty list.
                if (rc == ReturnCodes.Success && !string.IsNullOrEmpty(serializedQuotePayments))
                {
                    quotePayments.LoadSerialization(serializedQuotePayments);
                }
            }

            return rc;
        }

        /// <summary>
        /// Get the connection ticket required to connect to QBMS on behalf of the given client.
        /// </summary>
        /// <param name="gClientID">The client</param>
        /// <param name="sConnectionTicket">The connection ticket</param>
        /// <returns>The return code from the web service API</returns>
        public ReturnCodes GetQBMSConnectionTicketForClient(Guid gClientID, out string sConnectionTicket)
        {
            // Only a server timeout leads to a new login and a single retry.
            ReturnCodes rc = GetQBMSConnectionTicketForClientP(gClientID, out sConnectionTicket);

            if (rc == ReturnCodes.NetworkProblems)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetQBMSConnectionTicketForClientP(gClientID, out sConnectionTicket);
                }
            }

            return rc;
        }

        private ReturnCodes GetQBMSConnectionTicketForClientP(Guid gClientID, out string sConnectionTicket)
        {
            // The out parameter has to be set on every path. The caller gets an empty string when
            // the secure service cannot be obtained.
            sConnectionTicket = string.Empty;

            ReturnCodes rc;
            sParadigmPlus.SecureServices secureSvc;
            int? iServiceVerNo;

            if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
            {
                // The service result is cast to ReturnCodes without any range check.
                rc = (ReturnCodes)secureSvc.GetQBMSConnectionTicketForClient(gClientID, out sConnectionTicket);
            }

            return rc;
        }
        #endregion
    #region Private Implementation

        /// <summary>
        /// This functions checks to see if there are a templates registered in the PM Calc template table
        /// for this client.
        /// </summary>
        /// <param name="gClientID">the guid of the client</param>
        /// <returns>True if has templates False otherwise</returns>
        public bool HasTemplates(Guid gClientID)
        {
            // Only the flag is returned and the return code is dropped. A failed call, including a
            // failed login, therefore looks the same as having no templates.
            bool bHasTemplate = false;
            ReturnCodes rc = HasTemplatesP(gClientID, out bHasTemplate);

            if (rc == ReturnCodes.NetworkProblems)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = HasTemplatesP(gClientID, out bHasTemplate);
                }
            }
            return bHasTemplate;
        }

        private ReturnCodes HasTemplatesP(Guid gClientID, out bool bHasTemplates)
        {
            // false is the default for every path where the service is not reached.
            bHasTemplates = false;
            ReturnCodes rc;
            sParadigmPlus.SecureServices secureSvc;
            int? iServiceVerNo;

            if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
            {
                rc = (ReturnCodes)secureSvc.HasTemplates(gClientID, out bHasTemplates);
            }

            return rc;
        }

        /// <summary>
        /// This functions determines whether the supplied user is a valid user and whether
        /// the supplied email follows the users email on file.  If so, an email is sent
        /// to that user with a link to reset the password.
        /// </summary>
        /// <param name="sUser">(string) the username</param>
        /// <param name="sEmail">(string) the email on file for the user</param>
        /// <returns>A return code indicating success or failure</returns>
        public ReturnCodes ResetPassword(String sUser, String sEmail)
        {
            // Only a server timeout leads to a new login and a single retry. A retry can ask the
            // service to reset the password a second time for the same user and email.
            ReturnCodes rc = ResetPasswordP(sUser, sEmail);

            if (rc == ReturnCodes.NetworkProblems)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = ResetPasswordP(sUser, sEmail);
                }
            }
            return rc;
        }

        private ReturnCodes ResetPasswordP(string sUser, string sEmail)
        {
            ReturnCodes rc;
            sParadigmPlus.SecureServices secureSvc;
            int? iServiceVerNo;

            if (GetSecureServices(out secureSvc, out iServiceVerNo, out rc))
            {
                rc = secureSvc.ResetPassword(sUser, sEmail);
            }
            return rc;
        }
    #endregion
        #region Contact Search
      /// <summary>
      /// Performs the contact search with the given search parameters
      /// </summary>
      /// <param name="search">The search parameters.</param>
      /// <param name="results">The list of Contact search results.</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes PerformContactSearch(CommonLibrary.NameValue.SqlSearchList search,
                                              out CommonLibrary.ClientsStructSearchResultList results)
      {
         // This overload discards the page count. 0 results per page means all contacts come back
         // on page 0.
         int tempMaxPage = 1;

         // Null orderBy and ascending true are passed on as they are.
         return PerformContactSearch(search, 0, 0, null, true, ref tempMaxPage, out results);
      }

      /// <summary>
      /// Performs the contact search with the given search parameters
      /// </summary>
      /// <param name="search">The search parameters.</param>
      /// <param name="currentPage">Which page the client wants to display.</param>
      /// <param name="contactsPerPage">How many contacts to put on each page. If 0, then
      ///   all contacts are returned.</param>
      /// <param name="orderBy">How to order the results.</param>
      /// <param name="ascending">Whether to return the results in ascending order.</param>
      /// <param name="maxPage">This returns the total number of pages of contacts using
      ///   the given currentPage and contactsPerPage parameters.</param>
      /// <param name="results">The list of Contact search results.</param>
      /// <returns>The ReturnCode from the service</returns>
      public ReturnCodes PerformContactSearch(CommonLibrary.NameValue.SqlSearchList search, int currentPage,
                                              int contactsPerPage, string orderBy, bool ascending,
                                              ref int maxPage, out CommonLibrary.ClientsStructSearchResultList results)
      {
         // maxPage is passed by ref, so the retry starts from whatever value the first attempt
         // left in it.
         ReturnCodes rc = PerformContactSearchP(search, currentPage, contactsPerPage, orderBy, ascending,
                                                ref maxPage, out results);

         if (rc == ReturnCodes.NetworkProblems)
         {
            rc = this.LoginUser();
            if (rc == ReturnCodes.Success)
            {
               rc = PerformContactSearchP(search, currentPage, contactsPerPage, orderBy, ascending, ref maxPage, out results);
            }
         }
         return rc;
      }

        #endregion
   }
}
