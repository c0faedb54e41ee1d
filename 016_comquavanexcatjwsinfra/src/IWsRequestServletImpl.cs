namespace com.quavanex.catjwsinfra {
    using System;
    using System.IO;
    using java.io;
    using java.net;
    using java.util;
    using com.quavanex.catjsystem;

    /// <summary>
    /// Concrete implementaion of an IWsRequest object.
    /// </summary>
    public class IWsRequestServletImpl : IWsRequest {
        /// <summary>
        /// Every member forwards to this delegate without any check of its own, so a null request
        /// passed to the constructor only fails on the first call.
        /// </summary>
        private CATServletRequest request;

        /// <summary>
        /// Constructor of IWsRequestServletImpl.
        /// </summary>
        /// <param name="request">Servlet request object used as delegate.</param>
        public IWsRequestServletImpl(CATServletRequest request) {
            // No copy is taken, so any change made through this wrapper, such as a content length
            // or type, is seen by every other holder of the same request object.
            this.request = request;
        }

        /// <summary>
        /// Gets the content length of the request.
        /// </summary>
        /// <returns>Request's content length.</returns>
        public virtual int getContentLength() {
            // The value comes straight from the delegate, with no translation for a missing or
            // unknown length.
            return request.getContentLength();
        }

        /// <summary>
        /// Gets the content type of the request.
        /// </summary>
        /// <returns>Request's content type.</returns>
        public virtual String getContentType() {
            return request.getContentType();
        }

        /// <summary>
        /// Gets the InputStream of the request.
        /// </summary>
        /// <returns>Request's input stream.</returns>
        /// <exception cref="IOException">Thrown when an Input/Output error occured</exception>
        public virtual InputStream getInput() {
            // The stream belongs to the delegate, and this wrapper never closes it.
            return request.getInput();
        }

        /// <summary>
        /// Gets the request's URI path.
        /// </summary>
        /// <returns>the request's URI path.</returns>
        public virtual String getRequestURI() {
            return request.getRequestURI();
        }

        /// <summary>
        /// Sends back an error message.
        /// </summary>
        /// <param name="iStatus">Type of error.</param>
        /// <exception cref="IOException">Thrown when an Input/Output error occured</exception>
        public virtual void sendError(int iStatus) {
            // The status code goes through unchanged, so the caller picks the status value.
            request.sendError(iStatus, null);
        }

        /// <summary>
        /// Sets the request content length.
        /// </summary>
        /// <param name="iContentLength">Content length.</param>
        public virtual void setContentLength(int iContentLength) {
            request.setContentLength(iContentLength);
        }

        /// <summary>
        /// Sets the request content type.
        /// </summary>
        /// <param name="iContentType">Content type.</param> 
        public virtual void setContentType(String iContentType) {
            request.setContentType(iContentType);
        }

        /// <summary>
        /// Gets the request OutputStream.
        /// </summary>
        /// <returns>Request's output stream.</returns>
        /// <exception cref="IOException">Thrown when an Input/Output error occured</exception>
        public virtual OutputStream getOutput() {
            // Both streams come from the same delegate, so the same request object carries input
            // and output.
            return request.getOutput();
        }
    }
}
