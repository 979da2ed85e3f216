namespace Draw_Cs.ServiceReference1 {
    using System.Runtime.Serialization;
    using System;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Name="TempCat", Namespace="UpLoadClass")]
    public class TempCat : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        private double FilesizeField;
        
        private bool HasImageMapField;
        
        private int IfOtherUseField;
        
        private int TempCat_AllowFileTypeField;
        
        private string TempCat_AllowFileTypeNameField;
        
        private int TempCat_CatField;
        
        private string TempCat_CatNameField;
        
        private int TempCat_ClassField;
        
        private string TempCat_ClassNameField;
        
        private string TempCat_DescriptField;
        
        private int TempCat_IDField;
        
        private int TempCat_LayField;
        
        private int TempCat_ThumbHeightField;
        
        private int TempCat_ThumbWidthField;
        
        private bool TempCat_UseThumbField;
        
        private int TempCat_WaterIndexField;
        
        private string TempCat_WaterTextField;
        
        private int TempCat_WaterTypeField;
        
        private int TempCat_WaternumField;
        
        private bool TempTat_WaterOpenField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public double Filesize {
            get {
                return this.FilesizeField;
            }
            set {
                if ((this.FilesizeField.Equals(value) != true)) {
                    this.FilesizeField = value;
                    this.RaisePropertyChanged("Filesize");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool HasImageMap {
            get {
                return this.HasImageMapField;
            }
            set {
                if ((this.HasImageMapField.Equals(value) != true)) {
                    this.HasImageMapField = value;
                    this.RaisePropertyChanged("HasImageMap");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int IfOtherUse {
            get {
                return this.IfOtherUseField;
            }
            set {
                if ((this.IfOtherUseField.Equals(value) != true)) {
                    this.IfOtherUseField = value;
                    this.RaisePropertyChanged("IfOtherUse");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TempCat_AllowFileType {
            get {
                return this.TempCat_AllowFileTypeField;
            }
            set {
                if ((this.TempCat_AllowFileTypeField.Equals(value) != true)) {
                    this.TempCat_AllowFileTypeField = value;
                    this.RaisePropertyChanged("TempCat_AllowFileType");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string TempCat_AllowFileTypeName {
            get {
                return this.TempCat_AllowFileTypeNameField;
            }
            set {
                if ((object.ReferenceEquals(this.TempCat_AllowFileTypeNameField, value) != true)) {
                    this.TempCat_AllowFileTypeNameField = value;
                    this.RaisePropertyChanged("TempCat_AllowFileTypeName");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TempCat_Cat {
            get {
                return this.TempCat_CatField;
            }
            set {
                if ((this.TempCat_CatField.Equals(value) != true)) {
                    this.TempCat_CatField = value;
                    this.RaisePropertyChanged("TempCat_Cat");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string TempCat_CatName {
            get {
                return this.TempCat_CatNameField;
            }
            set {
                if ((object.ReferenceEquals(this.TempCat_CatNameField, value) != true)) {
                    this.TempCat_CatNameField = value;
                    this.RaisePropertyChanged("TempCat_CatName");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TempCat_Class {
            get {
                return this.TempCat_ClassField;
            }
            set {
                if ((this.TempCat_ClassField.Equals(value) != true)) {
                    this.TempCat_ClassField = value;
                    this.RaisePropertyChanged("TempCat_Class");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string TempCat_ClassName {
            get {
                return this.TempCat_ClassNameField;
            }
            set {
                if ((object.ReferenceEquals(this.TempCat_ClassNameField, value) != true)) {
                    this.TempCat_ClassNameField = value;
                    this.RaisePropertyChanged("TempCat_ClassName");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string TempCat_Descript {
            get {
                return this.TempCat_DescriptField;
            }
            set {
                if ((object.ReferenceEquals(this.TempCat_DescriptField, value) != true)) {
                    this.TempCat_DescriptField = value;
                    this.RaisePropertyChanged("TempCat_Descript");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TempCat_ID {
            get {
                return this.TempCat_IDField;
            }
            set {
                if ((this.TempCat_IDField.Equals(value) != true)) {
                    this.TempCat_IDField = value;
                    this.RaisePropertyChanged("TempCat_ID");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TempCat_Lay {
            get {
                return this.TempCat_LayField;
            }
            set {
                if ((this.TempCat_LayField.Equals(value) != true)) {
                    this.TempCat_LayField = value;
                    this.RaisePropertyChanged("TempCat_Lay");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TempCat_ThumbHeight {
            get {
                return this.TempCat_ThumbHeightField;
            }
            set {
                if ((this.TempCat_ThumbHeightField.Equals(value) != true)) {
                    this.TempCat_ThumbHeightField = value;
                    this.RaisePropertyChanged("TempCat_ThumbHeight");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TempCat_ThumbWidth {
            get {
                return this.TempCat_ThumbWidthField;
            }
            set {
                if ((this.TempCat_ThumbWidthField.Equals(value) != true)) {
                    this.TempCat_ThumbWidthField = value;
                    this.RaisePropertyChanged("TempCat_ThumbWidth");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool TempCat_UseThumb {
            get {
                return this.TempCat_UseThumbField;
            }
            set {
                if ((this.TempCat_UseThumbField.Equals(value) != true)) {
                    this.TempCat_UseThumbField = value;
                    this.RaisePropertyChanged("TempCat_UseThumb");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TempCat_WaterIndex {
            get {
                return this.TempCat_WaterIndexField;
            }
            set {
                if ((this.TempCat_WaterIndexField.Equals(value) != true)) {
                    this.TempCat_WaterIndexField = value;
                    this.RaisePropertyChanged("TempCat_WaterIndex");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string TempCat_WaterText {
            get {
                return this.TempCat_WaterTextField;
            }
            set {
                if ((object.ReferenceEquals(this.TempCat_WaterTextField, value) != true)) {
                    this.TempCat_WaterTextField = value;
                    this.RaisePropertyChanged("TempCat_WaterText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TempCat_WaterType {
            get {
                return this.TempCat_WaterTypeField;
            }
            set {
                if ((this.TempCat_WaterTypeField.Equals(value) != true)) {
                    this.TempCat_WaterTypeField = value;
                    this.RaisePropertyChanged("TempCat_WaterType");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int TempCat_Waternum {
            get {
                return this.TempCat_WaternumField;
            }
            set {
                if ((this.TempCat_WaternumField.Equals(value) != true)) {
                    this.TempCat_WaternumField = value;
                    this.RaisePropertyChanged("TempCat_Waternum");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool TempTat_WaterOpen {
            get {
                return this.TempTat_WaterOpenField;
            }
            set {
                if ((this.TempTat_WaterOpenField.Equals(value) != true)) {
                    this.TempTat_WaterOpenField = value;
                    this.RaisePropertyChanged("TempTat_WaterOpen");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

namespace Draw_Cs.ServiceReference1 {
    using System.Runtime.Serialization;
    using System.ServiceModel;
    using System;
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UplondFile", WrapperNamespace="UpLoadClass", IsWrapped=true)]
    public class UplondFileRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="UpLoadClass", Order=0)]
        public Draw_Cs.ServiceReference1.TempCat Tc;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="UpLoadClass", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")]
        public byte[] Bock;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="UpLoadClass", Order=2)]
        public int UserId;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="UpLoadClass", Order=3)]
        public string UserPsw;
        
        public UplondFileRequest() {
        }
        
        public UplondFileRequest(Draw_Cs.ServiceReference1.TempCat Tc, byte[] Bock, int UserId, string UserPsw) {
            this.Tc = Tc;
            this.Bock = Bock;
            this.UserId = UserId;
            this.UserPsw = UserPsw;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UplondFileResponse", WrapperNamespace="UpLoadClass", IsWrapped=true)]
    public class UplondFileResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="UpLoadClass", Order=0)]
        public bool UplondFileResult;
        
        public UplondFileResponse() {
        }
        
        public UplondFileResponse(bool UplondFileResult) {
            this.UplondFileResult = UplondFileResult;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="TempImg", WrapperNamespace="UpLoadClass", IsWrapped=true)]
    public class TempImgRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="UpLoadClass", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")]
        public byte[] buff;
        
        public TempImgRequest() {
        }
        
        public TempImgRequest(byte[] buff) {
            this.buff = buff;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(WrapperName="TempImgResponse", WrapperNamespace="UpLoadClass", IsWrapped=true)]
    public class TempImgResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="UpLoadClass", Order=0)]
        public string TempImgResult;
        
        public TempImgResponse() {
        }
        
        public TempImgResponse(string TempImgResult) {
            this.TempImgResult = TempImgResult;
        }
    }
}
